Namespace MinoLix.Web.BusinessObjects

    Public Class UserLogin
        Public Enum Status
            ''' <summary>
            ''' MembershipPresenter compares users.status with this member's number, so Active
            ''' matches rows whose status is 1.
            ''' </summary>
            Active = 1
        End Enum

        Public Property LoginName As String
        Public Property LoginStatus As Status
    End Class

    Public Class UserInformation
        Public Property UserID As String
    End Class

    ''' <summary>A list entry: Value is posted back, Text is shown.</summary>
    Public Class GenericListItem
        ''' <summary>
        ''' Step2Presenter.Items fills it from a query's first column as text, so a NULL becomes an
        ''' empty string.
        ''' </summary>
        Public Property Value As String
        Public Property Text As String
    End Class

    ''' <summary>
    ''' It adds no members and gives the promotions list its own element type.
    ''' </summary>
    Public Class Promotion
        Inherits GenericListItem
    End Class

    ''' <summary>One location of a dealer.</summary>
    Public Class Dealer
        Public Property DealerID As Integer
        Public Property DealerDisplay As String
    End Class

    ''' <summary>The choices of step 2, as saved in a cart.</summary>
    Public Class Step2Values
        ''' <summary>
        ''' A value of 0 makes Step2Presenter.SaveData insert a new cart, and any other value
        ''' updates that cart.
        ''' </summary>
        Public Property CartID As Integer
        Public Property UserID As String
        Public Property IdentifierID As Integer
        Public Property PromotionID As Integer
        Public Property DealerState As String
        Public Property DealerCity As String
        Public Property DealerName As String
        Public Property DealerID As Integer
        Public Property DealerNameOther As String
        Public Property InvoiceNumber As String
        Public Property PurchaseDate As Date
        ''' <summary>
        ''' Nothing reaches the database as NULL.
        ''' </summary>
        Public Property TireSizeID As Integer?
        Public Property TireModelOther As String
        Public Property TireSizeOther As String
        Public Property VehicleYearID As Integer
        Public Property VehicleMakeID As Integer
        Public Property VehicleModelID As Integer
    End Class

End Namespace
