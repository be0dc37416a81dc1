' Code-behind for the second step of a multi-step flow, where a signed-in user enters a purchase
' date and invoice number and picks a promotion, a dealer, the tire model and size, and the
' vehicle year, make and model. Two presenters are given this page as their view in Init, and data
' reaches the controls through the write-only IStep2View and IMembershipView properties. Each of
' those properties rebinds one list, and most add an empty-valued placeholder at index 0. The
' user, cart, identifier and promotion IDs survive postbacks in ViewState. The Next button
' validates, builds a Step2Values for the presenter's SaveData, and moves on to step 3 only if a
' cart ID other than -1 comes back through SaveCartID.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports MinoLix.Web
Imports MinoLix.Web.UI
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Presenters
Imports MinoLix.Web.Views

Partial Public Class mobile_CydeTec_user_step2
    Inherits BasePage
    Implements IStep2View
    Implements IMembershipView

#Region " Properties "

    ''' <summary>
    ''' Sentinel for a failed save: btnNext_Click reads this right after SavePageData, and it stays
    ''' -1 unless something sets SaveCartID during that call.
    ''' </summary>
    Private _saveCartID As Integer = -1

#Region " Page Properties "

    ''' <summary>
    ''' Returns a reference to the user's profile object
    ''' </summary>
    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            ' Typed view of the request's profile; Load reads CartID from it, and btnNext_Click
            ' writes CartID, PromotionID and SubmissionID back to it before saving.
            Return CType(Context.Profile, ProfileCommon)
        End Get
    End Property

    ''' <summary>
    ''' Return a reference to the Web application
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

#End Region

#Region " Interface to Page Controls "

    Private _isExistingUser As Boolean

    Public WriteOnly Property IsExistingUser() As Boolean Implements IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    Public WriteOnly Property LoginResult() As MinoLix.Web.BusinessObjects.UserLogin Implements IMembershipView.LoginResult
        Set(ByVal value As UserLogin)

        End Set
    End Property


    ''' <summary>
    ''' Nothing leaves UserID unchanged; otherwise the ID goes through the UserID setter, so it also
    ''' lands in ViewState and is still there on later postbacks.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As MinoLix.Web.BusinessObjects.UserInformation Implements IMembershipView.LoginUserInformation
        Set(ByVal value As UserInformation)
            If value IsNot Nothing Then
                Me.UserID = value.UserID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other list setters here, this clears the list, binds Value/Text, inserts an
    ''' empty-valued placeholder at index 0 and selects it. So SelectedIndex &gt; 0 is how handlers
    ''' and CSS tell a real choice from the prompt.
    ''' </summary>
    Public WriteOnly Property DealerCities() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerCities
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlCity.Items.Clear()
            ddlCity.DataSource = value
            ddlCity.DataValueField = "Value"
            ddlCity.DataTextField = "Text"
            ddlCity.DataBind()
            ddlCity.Items.Insert(0, New ListItem("*Dealer City", String.Empty))
            ddlCity.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Unlike the drop-downs, this list gets no placeholder, so any bound item is a real dealer and
    ''' an empty selection shows up as SelectedIndex -1 in ValidatePageData.
    ''' </summary>
    Public WriteOnly Property DealerLocations() As System.Collections.Generic.List(Of BusinessObjects.Dealer) Implements IStep2View.DealerLocations
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.Dealer))
            rblDealerLocation.Items.Clear()
            rblDealerLocation.DataSource = value
            rblDealerLocation.DataValueField = "DealerID"
            rblDealerLocation.DataTextField = "DealerDisplay"
            rblDealerLocation.DataBind()
            rblDealerLocation.Visible = True
            ' An empty list leaves the row's display style as it was; only a non-empty list
            ' un-hides the row.
            If value.Count > 0 Then
                trDealerLocation.Style.Item("display") = String.Empty
            End If
            ' A single location is selected automatically. When its text starts with "other" in
            ' any letter case, the list and row are hidden but the item stays selected, so
            ' validation passes and SavePageData still parses its DealerID.
            If value.Count = 1 Then
                rblDealerLocation.Items(0).Selected = True
                ' Hides the other button and only displays the other dealer
                If rblDealerLocation.Items.Item(0).Text.ToLower.StartsWith("other") Then
                    rblDealerLocation.Visible = False
                    trDealerLocation.Style.Item("display") = "none"
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bound to ddlDealerName, whose value feeds LoadDealerLocations when the name changes.
    ''' </summary>
    Public WriteOnly Property DealerNames() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerNames
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlDealerName.Items.Clear()
            ddlDealerName.DataSource = value
            ddlDealerName.DataValueField = "Value"
            ddlDealerName.DataTextField = "Text"
            ddlDealerName.DataBind()
            ddlDealerName.Items.Insert(0, New ListItem("*Dealer Name", String.Empty))
            ddlDealerName.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Bound to ddlDealerState. Its change handler is where the dealer cascade starts.
    ''' </summary>
    Public WriteOnly Property DealerStates() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerStates
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlDealerState.Items.Clear()
            ddlDealerState.DataSource = value
            ddlDealerState.DataValueField = "Value"
            ddlDealerState.DataTextField = "Text"
            ddlDealerState.DataBind()
            ddlDealerState.Items.Insert(0, New ListItem("*Dealer State", String.Empty))
            ddlDealerState.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Routed through UniqueIdentifierID so the value is kept in ViewState for SavePageData on a
    ''' later postback.
    ''' </summary>
    Public WriteOnly Property LoginUserUID() As Integer Implements IMembershipView.LoginUserUID
        Set(ByVal value As Integer)
            Me.UniqueIdentifierID = value
        End Set
    End Property

    ''' <summary>
    ''' The only place in this class that changes _saveCartID from its -1 starting value.
    ''' </summary>
    Public WriteOnly Property SaveCartID() As Integer Implements IStep2View.SaveCartID
        Set(ByVal value As Integer)
            _saveCartID = value
        End Set
    End Property

    Public WriteOnly Property SavedData() As MinoLix.Web.BusinessObjects.Step2Values Implements MinoLix.Web.Views.IStep2View.SavedData
        Set(ByVal value As MinoLix.Web.BusinessObjects.Step2Values)
            ' Saved selections are shown only when both the cart and the dealer are positive. For
            ' example, CartID 5 with DealerID 0 redisplays nothing and leaves the freshly bound
            ' lists on their placeholders.
            If value.CartID > 0 AndAlso value.DealerID > 0 Then
                DisplaySavedSelections(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Promotion objects are bound through their Value and Text members; the PromotionID getter
    ''' reads this list's selected value.
    ''' </summary>
    Public WriteOnly Property Promotions() As System.Collections.Generic.List(Of BusinessObjects.Promotion) Implements IStep2View.Promotions
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.Promotion))
            ddlPromotion.Items.Clear()
            ddlPromotion.DataSource = value
            ddlPromotion.DataValueField = "Value"
            ddlPromotion.DataTextField = "Text"
            ddlPromotion.DataBind()
            ddlPromotion.Items.Insert(0, New ListItem("*Choose Your Promotion", String.Empty))
            ddlPromotion.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Tire model list; its selected value is passed to the presenter by LoadTireSizes, and
    ''' SavePageData saves only its text.
    ''' </summary>
    Public WriteOnly Property TireModels() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.TireModels
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
            ddlTireModel.Items.Clear()
            ddlTireModel.DataSource = value
            ddlTireModel.DataValueField = "Value"
            ddlTireModel.DataTextField = "Text"
            ddlTireModel.DataBind()
            ddlTireModel.Items.Insert(0, New ListItem("*Tire Model Purchased", String.Empty))
            ddlTireModel.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Tire size list, filled after a model is chosen; SavePageData stores its text, not its value.
    ''' </summary>
    Public WriteOnly Property TireSizes() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.TireSizes
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
            ddlTireSize.Items.Clear()
            ddlTireSize.DataSource = value
            ddlTireSize.DataValueField = "Value"
            ddlTireSize.DataTextField = "Text"
            ddlTireSize.DataBind()
            ddlTireSize.Items.Insert(0, New ListItem("*Tire Size Purchased", String.Empty))
            ddlTireSize.SelectedIndex = 0
        End Set
    End Property


    ''' <summary>
    ''' Make list, filled only after a year is chosen (ddlYear_SelectedIndexChanged).
    ''' </summary>
    Public WriteOnly Property VehicleMakes() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.VehicleMakes
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
            ddlCarMake.Items.Clear()
            ddlCarMake.DataSource = value
            ddlCarMake.DataValueField = "Value"
            ddlCarMake.DataTextField = "Text"
            ddlCarMake.DataBind()
            ddlCarMake.Items.Insert(0, New ListItem("*Make of Car(e.g. Ford)", String.Empty))
            ddlCarMake.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Model list, filled from promotion, make and year in ddlCarMake_SelectedIndexChanged.
    ''' </summary>
    Public WriteOnly Property VehicleModels() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.VehicleModels
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
            ddlCarModel.Items.Clear()
            ddlCarModel.DataSource = value
            ddlCarModel.DataValueField = "Value"
            ddlCarModel.DataTextField = "Text"
            ddlCarModel.DataBind()
            ddlCarModel.Items.Insert(0, New ListItem("*Model of Car", String.Empty))
            ddlCarModel.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Year list, the top of the vehicle cascade; refetched whenever the promotion changes.
    ''' </summary>
    Public WriteOnly Property VehicleYears() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.VehicleYears
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
            ddlYear.Items.Clear()
            ddlYear.DataSource = value
            ddlYear.DataValueField = "Value"
            ddlYear.DataTextField = "Text"
            ddlYear.DataBind()
            ddlYear.Items.Insert(0, New ListItem("*Year of Car", String.Empty))
            ddlYear.SelectedIndex = 0
        End Set
    End Property


    Public WriteOnly Property SoccerLeagues() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.SoccerLeagues
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))

        End Set
    End Property

    Public WriteOnly Property DealerBrands() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerBrands
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))

        End Set
    End Property


    Public WriteOnly Property TireModel() As String Implements IStep2View.TireModel
        Set(ByVal value As String)

        End Set
    End Property


#End Region

    ' Non-interface public accessors

    Private _userID As String
    Public Property UserID() As String
        Get
            ' In VB an empty-string comparison is also true for Nothing, so an unset field falls
            ' back to ViewState on each read until a value is found.
            If _userID = "" Then
                _userID = ViewState("UserID")
            End If
            Return _userID
        End Get
        Set(ByVal value As String)
            ' Writing both field and ViewState keeps the value for the current request and for
            ' postbacks.
            _userID = value
            ViewState("UserID") = value
        End Set
    End Property

    Private _cartID As Integer
    Public Property CartID() As Integer
        Get
            ' Zero doubles as "not yet read", so a real value of 0 is re-read from ViewState each
            ' time; a missing ViewState entry converts to 0.
            If _cartID = 0 Then
                _cartID = ViewState("CartID")
            End If
            Return _cartID
        End Get
        Set(ByVal value As Integer)
            _cartID = value
            ViewState("CartID") = value
        End Set
    End Property

    Private _uniqueIdentifierID As Integer
    Public Property UniqueIdentifierID() As Integer
        Get
            ' Same lazy ViewState pattern as CartID, with 0 meaning unset.
            If _uniqueIdentifierID = 0 Then
                _uniqueIdentifierID = ViewState("UniqueIdentifierID")
            End If
            Return _uniqueIdentifierID
        End Get
        Set(ByVal value As Integer)
            _uniqueIdentifierID = value
            ViewState("UniqueIdentifierID") = value
        End Set
    End Property

    Private _promotionID As Integer
    Public Property PromotionID() As Integer
        Get
            ' Recomputed on every read rather than cached. The ViewState value is the fallback,
            ' and a real drop-down choice wins. For example, ViewState 7 with the list on its
            ' placeholder gives 7, and picking an item valued 9 gives 9.
            _promotionID = 0

            If Not ViewState("PromotionID") Is Nothing Then
                _promotionID = Integer.Parse(ViewState("PromotionID"))
            End If

            If Not ddlPromotion.SelectedItem Is Nothing Then
                ' Index 0 is the placeholder, so only a real promotion overrides the ViewState
                ' value.
                If ddlPromotion.SelectedValue IsNot String.Empty AndAlso ddlPromotion.SelectedIndex > 0 Then
                    _promotionID = CInt(ddlPromotion.SelectedValue)
                End If
            End If

            Return _promotionID
        End Get
        Set(ByVal value As Integer)
            _promotionID = value
            ViewState("PromotionID") = value
        End Set
    End Property

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Only the purchase date and the dealer location are checked here; other lists are not checked
    ''' before SavePageData parses them. Every problem adds to one message, and the count is
    ''' prefixed when shown. For example, a blank date plus no location shows "2 error(s) found…".
    ''' </summary>
    Protected Function ValidatePageData() As Boolean
        Dim valid As Boolean
        Dim errorCount As Integer = 0
        Dim errorMessage As New System.Text.StringBuilder _
            (" error(s) found.<br />Please correct the following item(s) and try again:<br /><hr />")
        Dim purchaseDate As DateTime

        If String.IsNullOrEmpty(txtPurchaseDate.Text) Then
            errorMessage.Append("'Date of purchase'").Append(" is a required entry.<br />")
            errorCount += 1
        Else
            ' The exact format accepts one- or two-digit month and day and a four-digit year; no
            ' provider is passed, so the current culture's calendar and separators apply.
            If DateTime.TryParseExact(txtPurchaseDate.Text, "M/d/yyyy", Nothing, System.Globalization.DateTimeStyles.None, purchaseDate) Then
                ' Together these two checks allow dates from exactly one year before today up to
                ' today, both ends included, since the parsed date has no time part.
                If DateTime.Compare(purchaseDate, Date.Today) > 0 Then
                    errorMessage.Append("'Date of purchase' cannot be in the future.")
                    errorCount += 1
                End If
                If (DateTime.Compare(purchaseDate, DateTime.Today.AddYears(-1))) < 0 Then
                    errorMessage.Append("'Date of purchase' cannot be more than one year old.")
                    errorCount += 1
                End If
            Else
                errorMessage.Append("'Date of purchase'").Append(" is not a valid date. Valid format is MM/DD/YYYY.<br />")
                errorCount += 1
            End If
        End If

        ' No location chosen. An empty or single-item list gets the plain required message; a
        ' longer list gets the multiple-locations message.
        If rblDealerLocation.SelectedIndex = -1 Then
            If rblDealerLocation.Items.Count <= 1 Then
                errorMessage.Append("'Dealer'").Append(" is a required selection.<br />")
            Else
                errorMessage.Append("There are multiple locations for this dealer. Please choose the location of the dealer where your tire purchase was made.")
            End If

            errorCount += 1
        End If

        ' The popup text starts with the count, which is why the builder's opening text begins
        ' with " error(s)".
        If errorCount > 0 Then
            ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.OK, GenericPopupMobile.PopUpIcon.Warning, "Validation Error", errorCount.ToString & errorMessage.ToString, String.Empty, String.Empty)
            valid = False
        Else
            valid = True
        End If

        Return valid
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Order matters here. The membership lookup comes first and can set UserID through
    ''' LoginUserInformation, before GetUniqueIdentifierID reads Me.UserID. Saved data is requested
    ''' last, after the lists it will select in have been bound.
    ''' </summary>
    Protected Sub LoadPageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadPageData", String.Empty)

        Dim userSearch As New UserLogin
        userSearch.LoginName = Page.User.Identity.Name
        userSearch.LoginStatus = UserLogin.Status.Active
        membershipPresenter.GetExistingUserInformation(userSearch)

        step2Presenter.GetPromotions(2, 2)
        step2Presenter.GetUniqueIdentifierID(Me.UserID)

        ' On a first request the promotion list has just been rebound to its placeholder and
        ' ViewState has no PromotionID, so PromotionID is 0 here unless set earlier.
        If CartID > 0 Then
            step2Presenter.LoadSavedData(PromotionID, CartID)
        End If
    End Sub

    ''' <summary>
    ''' Requires real selections in the promotion, year, make and model lists, because Integer.Parse
    ''' throws a FormatException on a placeholder's empty value.
    ''' </summary>
    Protected Sub SavePageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "SavePageData", String.Empty)

        Dim values As New BusinessObjects.Step2Values
        values.CartID = CartID
        values.UserID = Me.UserID
        values.IdentifierID = Me.UniqueIdentifierID
        values.PromotionID = Integer.Parse(ddlPromotion.SelectedValue)
        values.DealerState = ddlDealerState.SelectedValue
        values.DealerCity = ddlCity.SelectedValue
        values.DealerName = ddlDealerName.SelectedValue

        ' Safe to parse only after ValidatePageData has ensured a location is selected.
        values.DealerID = Integer.Parse(rblDealerLocation.SelectedValue)
        values.DealerNameOther = String.Empty
        values.InvoiceNumber = txtInvoiceNum.Text.Trim
        ' Date.Parse uses the current culture, while ValidatePageData checked the text against the
        ' exact M/d/yyyy pattern.
        values.PurchaseDate = Date.Parse(txtPurchaseDate.Text.Trim)
        ' Tire size is saved as display text in TireSizeOther with no ID, and the model likewise
        ' as text; DisplaySavedSelections matches them back by text.
        values.TireSizeID = New Nullable(Of Integer)
        values.TireModelOther = ddlTireModel.SelectedItem.Text
        values.TireSizeOther = ddlTireSize.SelectedItem.Text
        values.VehicleYearID = Integer.Parse(ddlYear.SelectedValue)
        values.VehicleMakeID = Integer.Parse(ddlCarMake.SelectedValue)
        values.VehicleModelID = Integer.Parse(ddlCarModel.SelectedValue)

        ' btnNext_Click then decides success purely from _saveCartID, which this call is expected
        ' to set via SaveCartID.
        step2Presenter.SaveData(values)
    End Sub


    ''' <summary>
    ''' Promotion is set first, and the states, tire models and years are fetched for it before
    ''' selections are applied, so those lists hold the saved values. City, dealer name, location,
    ''' tire size, make and model lists are not fetched in this method.
    ''' </summary>
    Protected Sub DisplaySavedSelections(ByVal selections As Step2Values)
        'Set promo on ViewState and not on textbox, so any change will revert back.
        Me.PromotionID = selections.PromotionID
        ddlPromotion.SelectedValue = selections.PromotionID
        ' Redisplayed with the current culture's short date pattern.
        txtPurchaseDate.Text = selections.PurchaseDate.ToShortDateString()

        txtInvoiceNum.Text = selections.InvoiceNumber

        step2Presenter.GetDealerStates(Me.PromotionID)
        ddlDealerState.SelectedValue = selections.DealerState
        ddlCity.SelectedValue = selections.DealerCity
        ddlDealerName.SelectedValue = selections.DealerName
        rblDealerLocation.SelectedValue = selections.DealerID

        step2Presenter.GetTireModels(Me.PromotionID)

        step2Presenter.GetVehicleYears(Me.PromotionID)

        ' Models are matched by text because SavePageData stored the text. The current selection
        ' is cleared first, because a DropDownList with two items marked Selected throws when it
        ' renders.
        If ddlTireModel.Items.FindByText(selections.TireModelOther) IsNot Nothing Then
            If ddlTireModel.SelectedIndex >= 0 Then ddlTireModel.Items(ddlTireModel.SelectedIndex).Selected = False
            ddlTireModel.Items.FindByText(selections.TireModelOther).Selected = True
        End If

        ' Same text matching and deselect-first order for the saved tire size.
        If ddlTireSize.Items.FindByText(selections.TireSizeOther) IsNot Nothing Then
            If ddlTireSize.SelectedIndex >= 0 Then ddlTireSize.Items(ddlTireSize.SelectedIndex).Selected = False
            ddlTireSize.Items.FindByText(selections.TireSizeOther).Selected = True
        End If

        ' The year is restored by value because SavePageData stored the year ID.
        ddlYear.SelectedValue = selections.VehicleYearID
        ddlCarMake.SelectedValue = selections.VehicleMakeID.ToString()
        ddlCarModel.SelectedValue = selections.VehicleModelID.ToString()
    End Sub

    Protected Sub LoadDealerCities()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadDealerCities", String.Empty)
        ' Cities depend on both the chosen state and the effective promotion (ViewState or
        ' drop-down).
        step2Presenter.GetDealerCities(New Step2Values With {.DealerState = ddlDealerState.SelectedValue, .PromotionID = Me.PromotionID})
    End Sub

    Protected Sub LoadDealerNames()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadDealerNames", String.Empty)
        Dim purchaseDate As DateTime
        ' TryParse is looser than ValidatePageData's exact format, so any date the current culture
        ' understands is enough to look up dealers.
        If DateTime.TryParse(txtPurchaseDate.Text, purchaseDate) Then
            step2Presenter.GetDealerNames(New Step2Values With {.DealerState = ddlDealerState.SelectedValue, .DealerCity = ddlCity.SelectedValue, .PromotionID = Me.PromotionID, .PurchaseDate = purchaseDate})
        Else
            ' Without a usable date the city goes back to its placeholder, so the user has to pick
            ' it again after fixing the date.
            ddlCity.SelectedIndex = 0
            ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.OK, GenericPopupMobile.PopUpIcon.Warning, "Purchase Date", "Missing or invalid 'Date of purchase'.", String.Empty, String.Empty)
        End If
    End Sub

    Protected Sub LoadDealerLocations()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadDealerLocations", String.Empty)
        Dim purchaseDate As DateTime
        ' Same date rule as LoadDealerNames, but a failure here leaves the dealer name selected
        ' and only shows the popup.
        If DateTime.TryParse(txtPurchaseDate.Text, purchaseDate) Then
            step2Presenter.GetDealerLocations(New Step2Values With {.DealerState = ddlDealerState.SelectedValue, .DealerCity = ddlCity.SelectedValue, .DealerName = ddlDealerName.SelectedValue, .PromotionID = Me.PromotionID, .PurchaseDate = purchaseDate})
        Else
            ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.OK, GenericPopupMobile.PopUpIcon.Warning, "Purchase Date", "Missing or invalid 'Date of purchase'.", String.Empty, String.Empty)
        End If
    End Sub

    Protected Sub LoadTireSizes()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadTireSizes", String.Empty)
        ' The model is passed as its raw selected value string.
        step2Presenter.GetTireSizes(Me.PromotionID, ddlTireModel.SelectedValue)
    End Sub

    Protected Sub LoadVehicleMakeData(ByVal yearID As Integer)
        Dim parameters As String = String.Empty
        ' The year goes into the trace text as "yearID=<n>".
        parameters = "yearID=" & yearID.ToString
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadVehicleMakeData", parameters)
        step2Presenter.GetVehicleMakes(Me.PromotionID, yearID)
    End Sub

    Protected Sub LoadVehicleModelData(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
        Dim parameters As String = String.Empty
        ' The trace text reads "promotionID=a;makeID=b;yearID=c".
        parameters = "promotionID=" & promotionID.ToString
        parameters += ";makeID=" & makeID.ToString
        parameters += ";yearID=" & yearID.ToString
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadVehicleModelData", parameters)
        step2Presenter.GetVehicleModels(promotionID, makeID, yearID)
    End Sub

#End Region

#Region " Event Handlers "

    Protected Sub User_Step2_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error

    End Sub

    ''' <summary>
    ''' Created in Init so both exist before Load and before any control change handler runs.
    ''' </summary>
    Private step2Presenter As Step2Presenter, membershipPresenter As MembershipPresenter

    Protected Sub User_Step2_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        membershipPresenter = New MembershipPresenter(Me)
        step2Presenter = New Step2Presenter(Me)
    End Sub

    Protected Sub User_Step2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The configured site name is URL-decoded and prefixed directly, with no separator added.
        Me.Page.Title = Server.UrlDecode(System.Configuration.ConfigurationManager.AppSettings("CydeTecWebSiteName")) & "Vehicle and Tire Info"

        If Request.IsAuthenticated Then

            If Not String.IsNullOrEmpty(Request.QueryString("adr")) Then
                ' Any adr value other than "1" stores "False"; an absent or empty adr leaves the
                ' session flag as it was.
                Session("useroverridden") = If(Request.QueryString("adr") = "1", "True", "False")
            End If

            ' On every request a positive profile cart overrides the ViewState CartID. This
            ' happens before LoadPageData, so saved data can load on the first visit.
            If Profile.CartID > 0 Then
                Me.CartID = Profile.CartID
            End If

            ' Lists are loaded only on the first request; postbacks rely on ViewState and on the
            ' change handlers to rebuild them.
            If Not Page.IsPostBack Then
                LoadPageData()

                Dim userInfo As New UserLogin
                userInfo.LoginName = Page.User.Identity.Name
                userInfo.LoginStatus = UserLogin.Status.Active
                Me.membershipPresenter.GetExistingUserInformation(userInfo)

                ' Repeats the membership lookup and identifier request already made inside
                ' LoadPageData.
                Me.step2Presenter.GetUniqueIdentifierID(Me.UserID)
            End If
        Else
            ' Ends the response here, so no control event handler runs without a signed-in user.
            HttpContext.Current.Response.Redirect("/mobile/cydetec/Login.aspx", True)
            HttpContext.Current.ApplicationInstance.CompleteRequest()

        End If

        ' Index 0 (placeholder) or -1 (empty list) gets requiredCSS and a real choice gets
        ' selectedCSS. Load runs before the SelectedIndexChanged handlers, so these classes
        ' reflect the selections as posted, not the lists those handlers rebuild afterwards.
        ddlPromotion.CssClass = CStr(IIf(ddlPromotion.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlDealerState.CssClass = CStr(IIf(ddlDealerState.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlCity.CssClass = CStr(IIf(ddlCity.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlDealerName.CssClass = CStr(IIf(ddlDealerName.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlTireModel.CssClass = CStr(IIf(ddlTireModel.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlTireSize.CssClass = CStr(IIf(ddlTireSize.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlYear.CssClass = CStr(IIf(ddlYear.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlCarMake.CssClass = CStr(IIf(ddlCarMake.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))
        ddlCarModel.CssClass = CStr(IIf(ddlCarModel.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS"))

    End Sub

    Protected Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("../step1cont.aspx")
    End Sub

    ''' <summary>
    ''' Validation failure shows its own popup and stays on the page. A save that leaves -1 sends an
    ''' error email and shows a popup. Any other cart ID is saved in the profile before the redirect
    ''' to step 3.
    ''' </summary>
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If ValidatePageData() Then
            SavePageData()
            If _saveCartID = -1 Then
                Dim ex As New Exception("Stored procedure returned -1.")
                Diagnostics.CurrentContext.SendErrorEmail(ex)

                ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.OK, GenericPopupMobile.PopUpIcon.Warning, "Save Page Data", "An error occurred while attempting to save the page data.", String.Empty, String.Empty)


            Else
                Profile.CartID = _saveCartID
                ' Parsing already succeeded inside SavePageData, so this value is a real promotion
                ' ID.
                Profile.PromotionID = CInt(ddlPromotion.SelectedValue)
                ' Zero is written for the submission on every successful save of this step.
                Profile.SubmissionID = 0
                Profile.Save()
                Response.Redirect("step3.aspx")
                HttpContext.Current.ApplicationInstance.CompleteRequest()
            End If
        End If
    End Sub

    Protected Sub ddlDealerState_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlDealerState.SelectedIndexChanged
        ' Everything below the state in the cascade is cleared, including the placeholders;
        ' choosing the state placeholder leaves the lower lists empty.
        ddlCity.Items.Clear()
        ddlDealerName.Items.Clear()
        rblDealerLocation.Items.Clear()
        If ddlDealerState.SelectedIndex > 0 Then
            LoadDealerCities()
        End If
    End Sub

    Protected Sub ddlCity_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlCity.SelectedIndexChanged
        ' Name and location depend on the city, so both are cleared before names are reloaded.
        ddlDealerName.Items.Clear()
        rblDealerLocation.Items.Clear()
        If ddlCity.SelectedIndex > 0 Then
            LoadDealerNames()
        End If
    End Sub

    Protected Sub ddlDealerName_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlDealerName.SelectedIndexChanged
        ' A new name invalidates any chosen location; the placeholder leaves the location list
        ' empty.
        rblDealerLocation.Items.Clear()
        If ddlDealerName.SelectedIndex > 0 Then
            LoadDealerLocations()
        End If
    End Sub

    Protected Sub ddlTireModel_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlTireModel.SelectedIndexChanged
        ' Sizes depend on the model, so they are emptied and reloaded only for a real model.
        ddlTireSize.Items.Clear()
        If ddlTireModel.SelectedIndex > 0 Then
            LoadTireSizes()
        End If
    End Sub

    Protected Sub ddlYear_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlYear.SelectedIndexChanged
        ddlCarMake.Items.Clear() ' Make and Model are cascading, so resetting them
        ddlCarModel.Items.Clear()

        Dim yearID As Integer
        ' TryParse guards against a non-numeric year value, so a bad value leaves make and model
        ' empty instead of throwing.
        If ddlYear.SelectedIndex > 0 AndAlso Integer.TryParse(ddlYear.SelectedValue, yearID) Then
            LoadVehicleMakeData(yearID)
        End If
    End Sub

    Protected Sub ddlCarMake_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlCarMake.SelectedIndexChanged
        'Execute Model subroutine
        ddlCarModel.Items.Clear()

        Dim makeID As Integer
        If ddlCarMake.SelectedIndex > 0 AndAlso Integer.TryParse(ddlCarMake.SelectedValue, makeID) Then
            ' The year is parsed without a guard; this relies on a make list existing only after a
            ' real year was chosen.
            LoadVehicleModelData(Me.PromotionID, makeID, Integer.Parse(ddlYear.SelectedValue))
        End If
    End Sub


    ''' <summary>
    ''' Each of these three fetches rebinds its list to the placeholder. Dealer city, name,
    ''' location, tire size, make and model lists are not cleared here. With an existing cart and a
    ''' real promotion, saved values are reapplied through SavedData.
    ''' </summary>
    Protected Sub ddlPromotion_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlPromotion.SelectedIndexChanged
        step2Presenter.GetDealerStates(Me.PromotionID)

        step2Presenter.GetTireModels(Me.PromotionID)

        step2Presenter.GetVehicleYears(Me.PromotionID)

        If Me.CartID > 0 AndAlso Me.PromotionID > 0 Then
            step2Presenter.LoadSavedData(Me.PromotionID, Me.CartID)
        End If
    End Sub

#End Region


End Class
