' Stand-in for the AJAX Control Toolkit, which NuGet does not serve here: the five types that the
' step 2 page uses, with only the members its markup sets, each doing the plainest form of its work.
Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit

    ''' <summary>Shows each of its panes.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class Accordion
        Inherits WebControl

        Private ReadOnly _panes As New List(Of AccordionPane)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Panes As List(Of AccordionPane)
            Get
                Return _panes
            End Get
        End Property

        Protected Overrides Sub CreateChildControls()
            For Each pane In _panes
                Controls.Add(pane)
            Next
        End Sub
    End Class

    ''' <summary>Shows its header above its content.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class AccordionPane
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single)>
        Public Property Header As ITemplate

        <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single)>
        Public Property Content As ITemplate

        Protected Overrides Sub CreateChildControls()
            For Each template In {Header, Content}
                Dim part As New Panel
                If template IsNot Nothing Then template.InstantiateIn(part)
                Controls.Add(part)
            Next
        End Sub
    End Class

    ''' <summary>An extender acts on the control that TargetControlID names.</summary>
    Public MustInherit Class ExtenderControlBase
        Inherits Control

        Public Property TargetControlID As String

        Protected Function FindSibling(id As String) As Control
            Return NamingContainer.FindControl(id)
        End Function
    End Class

    ''' <summary>Shows its validator's message at the field when the validator fails.</summary>
    Public Class ValidatorCalloutExtender
        Inherits ExtenderControlBase

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            CType(FindSibling(TargetControlID), BaseValidator).Display = ValidatorDisplay.Dynamic
        End Sub
    End Class

    ''' <summary>Shows WatermarkText as its text box's placeholder.</summary>
    Public Class TextBoxWatermarkExtender
        Inherits ExtenderControlBase

        Public Property WatermarkText As String

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            CType(FindSibling(TargetControlID), WebControl).Attributes("placeholder") = WatermarkText
        End Sub
    End Class

    ''' <summary>Keeps its popup button from posting the form.</summary>
    Public Class CalendarExtender
        Inherits ExtenderControlBase

        Public Property PopupButtonID As String

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            CType(FindSibling(PopupButtonID), ImageButton).OnClientClick = "return false;"
        End Sub
    End Class

End Namespace
