Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Each job of step 2, driven over HTTP against the served page and its freshly loaded database.</summary>
Public Class Step2Tests

    Private Shared ReadOnly Today As String = DateText(Date.Today)

    ''' <summary>
    ''' Formats with the invariant culture so the text is always month/day/year with slashes and no
    ''' leading zeros, whatever the test machine's culture is; the purchase-date box is filled and
    ''' compared in this form.
    ''' </summary>
    Private Shared Function DateText(day As Date) As String
        Return day.ToString("M/d/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Fills the form up to Next: Spring Tire Rebate, Tire Town in Austin bought today, Trail Grip, a 2024 Ford.</summary>
    Private Shared Function FillForm(page As Browser) As Browser
        ' The order of the calls matters: each list is filled only after its parent is chosen. The
        ' promotion fills states, tire models and years, the state fills cities, and the make
        ' fills models. The city is chosen together with the purchase date because the dealer
        ' names depend on that date.
        Return page.Choose("ddlPromotion", "Spring Tire Rebate").Choose("ddlDealerState", "TX") _
            .Choose("ddlCity", "Austin", "txtPurchaseDate", Today).Choose("ddlDealerName", "Tire Town") _
            .Choose("ddlTireModel", "Trail Grip").Choose("ddlYear", "2024").Choose("ddlCarMake", "Ford")
    End Function

    ' The rest of a good form: Tire Town's second location, the invoice, size 245/70R16 and the F-150.
    Private Shared ReadOnly GoodChoices As String() = {"rblDealerLocation", "2", "txtInvoiceNum", "INV-1", "ddlTireSize", "2", "ddlCarModel", "1"}

    ''' <summary>
    ''' Reads one stored profile property for a user straight from the database, so the tests can
    ''' check what Next saved without going through the page.
    ''' </summary>
    Private Shared Function ProfileValue(loginName As String, name As String) As Object
        Return Browser.Scalar("select property_value from profile_values where user_name = @p0 and property_name = @p1", loginName, name)
    End Function

    <Fact>
    Public Sub SignedOutVisitGoesToTheSignInPage()
        ' A browser with no sign-in cookie is redirected, and Location holds the redirect target.
        Assert.Equal("/mobile/cydetec/Login.aspx", New Browser().Open("/step2.aspx").Location)

        ' A filled form posted back without the sign-in cookie saves nothing.
        Dim signedOut = New Browser().Open("/step2.aspx")
        ' Borrowing a signed-in page's HTML makes the post carry a fully filled form while this
        ' browser still has no sign-in cookie.
        signedOut.Html = FillForm(Browser.SignedIn("erin")).Html
        Assert.Equal("/mobile/cydetec/Login.aspx", signedOut.Click("btnNext", GoodChoices).Location)
        ' No cart for erin shows that the redirect happened before anything was saved.
        Assert.Equal(0L, Browser.Scalar("select count(*) from carts join users using (user_id) where login_name = 'erin'"))
    End Sub

    <Fact>
    Public Sub SignedInVisitShowsTheTitleAndTheOpenPromotions()
        Dim page = Browser.SignedIn("alice")
        ' The lazy group with trimmed whitespace takes only the title text, even if the tag spans
        ' lines.
        Assert.Equal("CydeTec Tire Rebates - Vehicle and Tire Info", Regex.Match(page.Html, "<title>\s*(.*?)\s*</title>").Groups(1).Value)
        Assert.Equal({"*Choose Your Promotion", "Spring Tire Rebate", "Winter Tire Savings"}, page.OptionTexts("ddlPromotion"))
        ' All nine lists carry the required style before anything is chosen.
        For Each list In {"ddlPromotion", "ddlDealerState", "ddlCity", "ddlDealerName", "ddlTireModel", "ddlTireSize", "ddlYear", "ddlCarMake", "ddlCarModel"}
            Assert.Contains("class=""baseControl requiredCSS""", page.Tag(list))
        Next
    End Sub

    <Fact>
    Public Sub ChoosingAPromotionListsItsStatesTireModelsAndYears()
        Dim page = Browser.SignedIn("alice").Choose("ddlPromotion", "Winter Tire Savings")
        ' Each dependent list keeps its asterisk prompt first, followed only by the values that
        ' belong to the chosen promotion.
        Assert.Equal({"*Dealer State", "NM"}, page.OptionTexts("ddlDealerState"))
        Assert.Equal({"*Tire Model Purchased", "Snow Master"}, page.OptionTexts("ddlTireModel"))
        Assert.Equal({"*Year of Car", "2023"}, page.OptionTexts("ddlYear"))
        ' Once a value is chosen, the list switches from the required style to the selected style.
        Assert.Contains("class=""baseControl selectedCSS""", page.Tag("ddlPromotion"))
    End Sub

    <Fact>
    Public Sub DealerStateCityAndNameListTheDealersLocations()
        Dim page = Browser.SignedIn("alice").Choose("ddlPromotion", "Spring Tire Rebate")
        Assert.Equal({"*Dealer State", "OK", "TX"}, page.OptionTexts("ddlDealerState"))
        page.Choose("ddlDealerState", "TX")
        Assert.Equal({"*Dealer City", "Austin", "Dallas"}, page.OptionTexts("ddlCity"))
        ' Old Tire Shop took part only in 2015 and 2016.
        page.Choose("ddlCity", "Austin", "txtPurchaseDate", Today)
        ' The purchase date is today, so Old Tire Shop is left out. Any Other Dealer is listed
        ' with the real dealers.
        Assert.Equal({"*Dealer Name", "Any Other Dealer", "Tire Town", "Wheel World"}, page.OptionTexts("ddlDealerName"))

        page.Choose("ddlDealerName", "Tire Town")
        ' A dealer with several locations shows them all unselected, and the location row is
        ' visible.
        Assert.Equal({("100 Congress Ave", False), ("200 Lamar Blvd", False), ("300 Guadalupe St", False)}, page.Radios("rblDealerLocation"))
        Assert.DoesNotContain("none", page.Tag("trDealerLocation"))
        page.Choose("ddlDealerName", "Wheel World")
        ' A dealer with a single location has it selected already.
        Assert.Equal({("55 Oltorf St", True)}, page.Radios("rblDealerLocation"))
        page.Choose("ddlDealerName", "Any Other Dealer")
        Assert.Empty(page.Radios("rblDealerLocation"))
        ' Spaces are removed so that a style written as "display: none" also matches.
        Assert.Contains("display:none", page.Tag("trDealerLocation").Replace(" ", ""))
    End Sub

    <Fact>
    Public Sub ChoosingACityWithoutAPurchaseDateWarnsAndResetsTheCity()
        Dim page = Browser.SignedIn("alice").Choose("ddlPromotion", "Spring Tire Rebate").Choose("ddlDealerState", "TX") _
            .Choose("ddlCity", "Austin", "txtPurchaseDate", "")
        ' With no date, both the date label and the message appear, and the city is put back to
        ' its prompt. That leaves the dealer names list empty.
        Assert.Contains("Purchase Date", page.Html)
        Assert.Contains("Missing or invalid 'Date of purchase'.", page.Html)
        Assert.Equal("*Dealer City", page.SelectedText("ddlCity"))
        Assert.Empty(page.OptionTexts("ddlDealerName"))
    End Sub

    <Fact>
    Public Sub TireModelListsItsSizes()
        Dim page = Browser.SignedIn("alice").Choose("ddlPromotion", "Spring Tire Rebate").Choose("ddlTireModel", "Highway Comfort")
        Assert.Equal({"*Tire Size Purchased", "205/55R16", "215/60R16"}, page.OptionTexts("ddlTireSize"))
    End Sub

    <Fact>
    Public Sub VehicleYearListsMakesAndMakeListsModels()
        Dim page = Browser.SignedIn("alice").Choose("ddlPromotion", "Spring Tire Rebate").Choose("ddlYear", "2024")
        Assert.Equal({"*Make of Car(e.g. Ford)", "Ford", "Toyota"}, page.OptionTexts("ddlCarMake"))
        page.Choose("ddlCarMake", "Ford")
        Assert.Equal({"*Model of Car", "Escape", "F-150"}, page.OptionTexts("ddlCarModel"))
    End Sub

    <Fact>
    Public Sub NextWithMistakesShowsTheValidationPopupAndSavesNothing()
        Dim page = FillForm(Browser.SignedIn("alice"))
        ' The location radio is left out, so with Tire Town's three locations exactly one error is
        ' expected.
        page.Click("btnNext", "txtInvoiceNum", "INV-1", "ddlTireSize", "2", "ddlCarModel", "1")
        Assert.Contains("Validation Error", page.Html)
        Assert.Contains("1 error(s) found.", page.Html)
        Assert.Contains("There are multiple locations for this dealer.", page.Html)

        ' Each pair is a date and its expected message. The cases are an empty date, a year-first
        ' form not accepted, tomorrow, and one day past the one-year limit.
        For Each mistake In {("", "'Date of purchase' is a required entry."),
                             ("2024-01-31", "'Date of purchase' is not a valid date."),
                             (DateText(Date.Today.AddDays(1)), "'Date of purchase' cannot be in the future."),
                             (DateText(Date.Today.AddYears(-1).AddDays(-1)), "'Date of purchase' cannot be more than one year old.")}
            ' The date goes on the end of the good choices, so it is the only mistake in each
            ' post. The same page is posted again each time.
            page.Click("btnNext", GoodChoices.Concat({"txtPurchaseDate", mistake.Item1}).ToArray())
            Assert.Contains("1 error(s) found.", page.Html)
            Assert.Contains(mistake.Item2, page.Html)
        Next
        ' None of the five rejected posts may leave a cart behind.
        Assert.Equal(0L, Browser.Scalar("select count(*) from carts join users using (user_id) where login_name = 'alice'"))
    End Sub

    <Fact>
    Public Sub NextWithGoodDataSavesTheCartAndTheProfile()
        Dim page = FillForm(Browser.SignedIn("bob")).Click("btnNext", GoodChoices)
        ' A good save redirects to step 3.
        Assert.EndsWith("step3.aspx", page.Location)
        ' The query pins every saved column. Trail Grip and its size are stored as text, with
        ' tire_size_id null. The location value 2 ends up as dealer_id 2, and the year, make and
        ' model ids are all 1.
        Dim cartID = Browser.Scalar("select cart_id from carts join users u using (user_id) where login_name = 'bob' and identifier_id = u.unique_identifier_id " &
                                    "and promotion_id = 1 and dealer_state = 'TX' and dealer_city = 'Austin' and dealer_name = 'Tire Town' and dealer_id = 2 " &
                                    "and invoice_number = 'INV-1' and purchase_date = current_date and tire_size_id is null and tire_model_other = 'Trail Grip' " &
                                    "and tire_size_other = '245/70R16' and vehicle_year_id = 1 and vehicle_make_id = 1 and vehicle_model_id = 1")
        Assert.NotNull(cartID)
        ' The profile keeps the new cart id as text, with promotion 1 and submission 0.
        Assert.Equal(cartID.ToString(), ProfileValue("bob", "CartID"))
        Assert.Equal("1", ProfileValue("bob", "PromotionID"))
        Assert.Equal("0", ProfileValue("bob", "SubmissionID"))
    End Sub

    <Fact>
    Public Sub NextWhenTheSaveFailsMailsTheErrorAndShowsThePopup()
        ' The profile names a cart that carol does not have.
        Browser.Scalar("insert into profile_values values ('carol', 'CartID', '99999')")
        ' The pickup folder comes from the site's own web.config, so the test reads the mail files
        ' the site writes there.
        Dim pickupFolder = XDocument.Load(Path.Combine(Browser.SourceFolder, "web.config")).Descendants("specifiedPickupDirectory").First().Attribute("pickupDirectoryLocation").Value
        ' A snapshot of the existing files lets only the new mail be picked out. The folder may
        ' not exist before the first mail.
        Dim mailsBefore = If(Directory.Exists(pickupFolder), Directory.GetFiles(pickupFolder), {})

        Dim page = FillForm(Browser.SignedIn("carol")).Click("btnNext", GoodChoices)
        ' A failed save stays on the page instead of redirecting.
        Assert.Null(page.Location)
        Assert.Contains("Save Page Data", page.Html)
        Assert.Contains("An error occurred while attempting to save the page data.", page.Html)
        ' Single requires exactly one new mail for this failure.
        Dim mail = Directory.GetFiles(pickupFolder).Except(mailsBefore).Single()
        Assert.Contains("Stored procedure returned -1.", File.ReadAllText(mail))
        Assert.Contains("SavePageData", File.ReadAllText(mail))
        ' The failed save leaves carol without a cart.
        Assert.Equal(0L, Browser.Scalar("select count(*) from carts join users using (user_id) where login_name = 'carol'"))
    End Sub

    <Fact>
    Public Sub ComingBackShowsTheSavedCartAndNextUpdatesIt()
        FillForm(Browser.SignedIn("dave")).Click("btnNext", GoodChoices)
        ' Signing in again loads the page fresh from the saved cart.
        Dim page = Browser.SignedIn("dave")
        Dim expected = {("ddlPromotion", "Spring Tire Rebate"), ("ddlDealerState", "TX"), ("ddlCity", "Austin"), ("ddlDealerName", "Tire Town"),
                        ("ddlTireModel", "Trail Grip"), ("ddlTireSize", "245/70R16"), ("ddlYear", "2024"), ("ddlCarMake", "Ford"), ("ddlCarModel", "F-150")}
        For Each choice In expected
            Assert.Equal(choice.Item2, page.SelectedText(choice.Item1))
        Next
        ' Location value 2 from the first save is Lamar Blvd, and it comes back selected.
        Assert.Contains(("200 Lamar Blvd", True), page.Radios("rblDealerLocation"))
        ' The text boxes are checked through the posted form fields, not the visible text.
        Assert.Equal(Today, page.FormFields()("txtPurchaseDate"))
        Assert.Equal("INV-1", page.FormFields()("txtInvoiceNum"))

        ' Choosing the promotion again, while the cart exists, applies the saved choices again.
        page.Choose("ddlPromotion", "Winter Tire Savings").Choose("ddlPromotion", "Spring Tire Rebate")
        ' After the promotion is switched away and back, every saved choice is applied again.
        For Each choice In expected
            Assert.Equal(choice.Item2, page.SelectedText(choice.Item1))
        Next

        ' Only the invoice changes; every other field keeps the value already on the page.
        page.Click("btnNext", "txtInvoiceNum", "INV-2")
        Assert.EndsWith("step3.aspx", page.Location)
        Assert.Equal(1L, Browser.Scalar("select count(*) from carts join users using (user_id) where login_name = 'dave' and invoice_number = 'INV-2'"))
        ' The second Next updates the existing cart, so dave still has exactly one.
        Assert.Equal(1L, Browser.Scalar("select count(*) from carts join users using (user_id) where login_name = 'dave'"))
    End Sub

    ''' <summary>
    ''' Back needs no form values; only the redirect target is checked.
    ''' </summary>
    <Fact>
    Public Sub BackGoesToStep1()
        ' ../step1cont.aspx, seen from /step2.aspx.
        Assert.Equal("/step1cont.aspx", Browser.SignedIn("alice").Click("btnBack").Location)
    End Sub

End Class
