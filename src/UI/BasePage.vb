Namespace MinoLix.Web.UI

    ''' <summary>The site's pages derive from it.</summary>
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class

End Namespace
