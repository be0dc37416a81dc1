Imports System.Collections.Generic
Imports System.Data
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters

    ''' <summary>Reads step 2's lists and its saved cart for the view, and saves the cart.</summary>
    Public Class Step2Presenter
        Private ReadOnly _view As IStep2View

        ' A dealer location takes part in a promotion between a start and an end date.
        Private Const FromDealers As String = " from dealers d join dealer_promotions dp on dp.dealer_id = d.dealer_id where dp.promotion_id = @p0"
        Private Const InDealerDates As String = " and d.state = @p1 and d.city = @p2 and @p3::date between dp.start_date and dp.end_date"
        ''' <summary>
        ''' The 16 columns match CartValues and SaveData's argument order one for one, so changing
        ''' one of the three means changing all of them.
        ''' </summary>
        Private Const CartColumns As String = "user_id, identifier_id, promotion_id, dealer_state, dealer_city, dealer_name, dealer_id, dealer_name_other, invoice_number, purchase_date, tire_size_id, tire_model_other, tire_size_other, vehicle_year_id, vehicle_make_id, vehicle_model_id"
        Private Const CartValues As String = "(@p0::uuid, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15)"

        Public Sub New(view As IStep2View)
            _view = view
        End Sub

        ''' <summary>Runs a query whose first two columns are each item's value and text.</summary>
        Private Shared Function Items(Of T As {GenericListItem, New})(sql As String, ParamArray args() As Object) As List(Of T)
            Dim list As New List(Of T)
            For Each row As DataRow In Query(sql, args).Rows
                list.Add(New T With {.Value = row(0).ToString(), .Text = row(1).ToString()})
            Next
            Return list
        End Function

        Public Sub GetPromotions(websiteID As Integer, statusID As Integer)
            ' Value is promotion_id and Text is its name, in promotion_id order.
            _view.Promotions = Items(Of Promotion)("select promotion_id, name from promotions where website_id = @p0 and status_id = @p1 order by promotion_id", websiteID, statusID)
        End Sub

        Public Sub GetUniqueIdentifierID(userID As String)
            ' Scalar gives Nothing when no user has this user_id, and the view then gets 0.
            _view.LoginUserUID = CInt(If(Scalar("select unique_identifier_id from users where user_id::text = @p0", userID), 0))
        End Sub

        Public Sub GetDealerStates(promotionID As Integer)
            ' The state is both value and text; distinct folds a state with several dealer
            ' locations into one entry, and unlike the dealer names, no date filter applies.
            _view.DealerStates = Items(Of GenericListItem)("select distinct d.state, d.state" & FromDealers & " order by 1", promotionID)
        End Sub

        Public Sub GetDealerCities(values As Step2Values)
            ' Only cities of the chosen state, passed as @p1, are listed.
            _view.DealerCities = Items(Of GenericListItem)("select distinct d.city, d.city" & FromDealers & " and d.state = @p1 order by 1", values.PromotionID, values.DealerState)
        End Sub

        Public Sub GetDealerNames(values As Step2Values)
            ' A dealer is listed only when the purchase date lies in its promotion period, so
            ' changing the date can empty this list.
            _view.DealerNames = Items(Of GenericListItem)("select distinct d.dealer_name, d.dealer_name" & FromDealers & InDealerDates & " order by 1",
                                                          values.PromotionID, values.DealerState, values.DealerCity, values.PurchaseDate)
        End Sub

        Public Sub GetDealerLocations(values As Step2Values)
            Dim locations As New List(Of Dealer)
            ' Adds the chosen name as @p4 on top of the same date filter; each location's value is
            ' its dealer_id and its text is the address.
            For Each row As DataRow In Query("select d.dealer_id, d.address" & FromDealers & InDealerDates & " and d.dealer_name = @p4 order by d.dealer_id",
                                             values.PromotionID, values.DealerState, values.DealerCity, values.PurchaseDate, values.DealerName).Rows
                locations.Add(New Dealer With {.DealerID = CInt(row(0)), .DealerDisplay = row(1).ToString()})
            Next
            _view.DealerLocations = locations
        End Sub

        Public Sub GetTireModels(promotionID As Integer)
            ' Value is tire_model_id and Text is the model name, ordered by name.
            _view.TireModels = Items(Of GenericListItem)("select tire_model_id, name from tire_models where promotion_id = @p0 order by name", promotionID)
        End Sub

        Public Sub GetTireSizes(promotionID As Integer, tireModelID As Integer)
            ' The join keeps sizes to a model of this promotion, so a model ID with no row in this
            ' promotion gives an empty list.
            _view.TireSizes = Items(Of GenericListItem)("select s.tire_size_id, s.size from tire_sizes s join tire_models m on m.tire_model_id = s.tire_model_id where m.promotion_id = @p0 and m.tire_model_id = @p1 order by s.size", promotionID, tireModelID)
        End Sub

        Public Sub GetVehicleYears(promotionID As Integer)
            ' The newest year comes first.
            _view.VehicleYears = Items(Of GenericListItem)("select year_id, year from vehicle_years where promotion_id = @p0 order by year desc", promotionID)
        End Sub

        Public Sub GetVehicleMakes(promotionID As Integer, yearID As Integer)
            ' distinct is needed because a make has a row for each of its models in the year.
            _view.VehicleMakes = Items(Of GenericListItem)("select distinct k.make_id, k.name from vehicle_models m join vehicle_makes k on k.make_id = m.make_id join vehicle_years y on y.year_id = m.year_id where y.promotion_id = @p0 and m.year_id = @p1 order by 2", promotionID, yearID)
        End Sub

        Public Sub GetVehicleModels(promotionID As Integer, makeID As Integer, yearID As Integer)
            _view.VehicleModels = Items(Of GenericListItem)("select m.model_id, m.name from vehicle_models m join vehicle_years y on y.year_id = m.year_id where y.promotion_id = @p0 and m.make_id = @p1 and m.year_id = @p2 order by 2", promotionID, makeID, yearID)
        End Sub

        ''' <summary>
        ''' Adds a cart when CartID is 0, else updates that cart of that user. The view gets the
        ''' saved cart's ID, or -1 when nothing was saved.
        ''' </summary>
        Public Sub SaveData(values As Step2Values)
            ' The update only matches a cart whose user_id is this user, so another user's cart ID
            ' updates nothing, returns no row and yields -1.
            Dim sql = If(values.CartID = 0,
                         "insert into carts (" & CartColumns & ") values " & CartValues & " returning cart_id",
                         "update carts set (" & CartColumns & ") = " & CartValues & " where cart_id = @p16 and user_id = @p0::uuid returning cart_id")
            ' Arguments bind in order, UserID to @p0 through VehicleModelID to @p15, then CartID
            ' to @p16, which only the update reads.
            _view.SaveCartID = CInt(If(Scalar(sql, values.UserID, values.IdentifierID, values.PromotionID, values.DealerState, values.DealerCity,
                                              values.DealerName, values.DealerID, values.DealerNameOther, values.InvoiceNumber, values.PurchaseDate,
                                              values.TireSizeID, values.TireModelOther, values.TireSizeOther, values.VehicleYearID,
                                              values.VehicleMakeID, values.VehicleModelID, values.CartID), -1))
        End Sub

        ''' <summary>
        ''' Hands the view the saved cart (of any promotion when promotionID is 0), after binding the
        ''' lists that its choices are selected in; an empty Step2Values when there is none.
        ''' </summary>
        Public Sub LoadSavedData(promotionID As Integer, cartID As Integer)
            Dim saved As New Step2Values
            ' A promotionID of 0 matches any cart; otherwise the cart's promotion must equal it,
            ' so promotionID 5 finds a cart of promotion 5 but not one of promotion 7.
            Dim rows = Query("select * from carts where cart_id = @p0 and @p1 in (0, promotion_id)", cartID, promotionID).Rows
            If rows.Count > 0 Then
                Dim row = rows(0)
                saved = New Step2Values With {
                    .CartID = CInt(row("cart_id")), .PromotionID = CInt(row("promotion_id")), .PurchaseDate = CDate(row("purchase_date")),
                    .InvoiceNumber = row("invoice_number").ToString(), .DealerState = row("dealer_state").ToString(),
                    .DealerCity = row("dealer_city").ToString(), .DealerName = row("dealer_name").ToString(), .DealerID = CInt(row("dealer_id")),
                    .TireModelOther = row("tire_model_other").ToString(), .TireSizeOther = row("tire_size_other").ToString(),
                    .VehicleYearID = CInt(row("vehicle_year_id")), .VehicleMakeID = CInt(row("vehicle_make_id")), .VehicleModelID = CInt(row("vehicle_model_id"))}
                ' The lists are rebound in dependency order, cities from the state, names from
                ' city and date, and locations from the name, so the saved choices can be selected
                ' in them.
                GetDealerCities(saved)
                GetDealerNames(saved)
                GetDealerLocations(saved)
                ' The model ID is looked up by the saved TireModelOther name, and with no match 0
                ' is passed on.
                GetTireSizes(saved.PromotionID, CInt(If(Scalar("select tire_model_id from tire_models where promotion_id = @p0 and name = @p1", saved.PromotionID, saved.TireModelOther), 0)))
                GetVehicleMakes(saved.PromotionID, saved.VehicleYearID)
                GetVehicleModels(saved.PromotionID, saved.VehicleMakeID, saved.VehicleYearID)
            End If
            _view.SavedData = saved
        End Sub

    End Class

End Namespace
