Imports System.Collections.Generic
Imports MinoLix.Web.BusinessObjects

Namespace MinoLix.Web.Views

    ''' <summary>
    ''' Its properties are write-only, so presenters push results in and the view decides how to
    ''' show them.
    ''' </summary>
    Public Interface IMembershipView
        ''' <summary>
        ''' MembershipPresenter sets this and the next two together, and those two are Nothing when
        ''' no user matched.
        ''' </summary>
        WriteOnly Property IsExistingUser As Boolean
        WriteOnly Property LoginResult As UserLogin
        WriteOnly Property LoginUserInformation As UserInformation
        ''' <summary>
        ''' Step2Presenter.GetUniqueIdentifierID sets it, and it is 0 when the user is not found.
        ''' </summary>
        WriteOnly Property LoginUserUID As Integer
    End Interface

    ''' <summary>Step 2 also takes the user's unique identifier ID through IMembershipView.</summary>
    Public Interface IStep2View
        Inherits IMembershipView

        ''' <summary>
        ''' It is typed as Promotion, unlike the other lists, which are GenericListItem.
        ''' </summary>
        WriteOnly Property Promotions As List(Of Promotion)
        WriteOnly Property DealerStates As List(Of GenericListItem)
        WriteOnly Property DealerCities As List(Of GenericListItem)
        WriteOnly Property DealerNames As List(Of GenericListItem)
        WriteOnly Property DealerLocations As List(Of Dealer)
        WriteOnly Property DealerBrands As List(Of GenericListItem)
        WriteOnly Property TireModels As List(Of GenericListItem)
        WriteOnly Property TireModel As String
        WriteOnly Property TireSizes As List(Of GenericListItem)
        WriteOnly Property VehicleYears As List(Of GenericListItem)
        WriteOnly Property VehicleMakes As List(Of GenericListItem)
        WriteOnly Property VehicleModels As List(Of GenericListItem)
        WriteOnly Property SoccerLeagues As List(Of GenericListItem)
        WriteOnly Property SaveCartID As Integer
        ''' <summary>
        ''' Step2Presenter sets an empty Step2Values rather than Nothing when no cart is found.
        ''' </summary>
        WriteOnly Property SavedData As Step2Values
    End Interface

End Namespace
