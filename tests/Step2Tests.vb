Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The jobs of Step 2, through the started site with the sample data and the tests' users.
''' </summary>
Public Class Step2Tests

    ''' <summary>
    ''' Browser.SignIn posts the login form with the user name as the password too, so the returned
    ''' browser stands on whatever page the site sends that user to after sign-in.
    ''' </summary>
    Private Shared Function SignedIn(ByVal user As String) As Browser
        Dim browser As New Browser()
        browser.SignIn(user)
        Return browser
    End Function

    ''' <summary>
    ''' The first h3 of the page, or an empty string when there is none, since a failed match's
    ''' group value is empty.
    ''' </summary>
    Private Shared Function PopupTitle(ByVal browser As Browser) As String
        Return Regex.Match(browser.Html, "<h3>(.*?)</h3>").Groups(1).Value
    End Function

    ''' <summary>
    ''' Reads every file in the folder named by STEP2_MAIL and returns the first whose text holds
    ''' the given text, or Nothing when none does.
    ''' </summary>
    Private Shared Function MailContaining(ByVal text As String) As String
        Return Directory.GetFiles(Environment.GetEnvironmentVariable("STEP2_MAIL")).Select(AddressOf File.ReadAllText).
            FirstOrDefault(Function(mail) mail.Contains(text))
    End Function

    ''' <summary>
    ''' Formats as M/d/yyyy with no leading zeros, the form the purchase date box is typed in.
    ''' </summary>
    Private Shared Function DaysFromToday(ByVal days As Integer) As String
        Return DateTime.Today.AddDays(days).ToString("M/d/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Chooses a dealer with one location, a tire and a vehicle, and presses Next.
    ''' </summary>
    Private Shared Sub NextWithValidSelections(ByVal browser As Browser)
        ' Each post names the changed list as the event target, as its autopostback would, and the
        ' posts go in this order because each list is filled from the choice before it.
        browser.Post("ddlDealerState", "ddlDealerState", "Ohio")
        ' The date goes with the city because dealer names are only listed for a purchase date,
        ' and yesterday keeps it valid.
        browser.Post("ddlCity", "ddlCity", "Columbus", "txtPurchaseDate", DaysFromToday(-1))
        browser.Post("ddlDealerName", "ddlDealerName", "Wheel Works")
        browser.Post("ddlTireModel", "ddlTireModel", "Trail Grip")
        browser.Post("ddlYear", "ddlYear", "1")
        browser.Post("ddlCarMake", "ddlCarMake", "1")
        ' An empty event target with btnNext.x and btnNext.y posts as a click on the Next image
        ' button.
        browser.Post("", "ddlTireSize", "2", "ddlCarModel", "2", "txtInvoiceNum", "INV-7", "btnNext.x", "5", "btnNext.y", "5")
    End Sub

    <Fact>
    Public Sub OpensWithTitleUserAndPromotionLists()
        Dim browser As Browser = SignedIn("alice")

        Assert.Equal("/CydeTec/User/Step2.aspx", browser.Location.AbsolutePath)
        Assert.Equal("CydeTec Tire Rebate - Vehicle and Tire Info", Regex.Match(browser.Html, "<title>\s*(.*?)\s*</title>").Groups(1).Value)
        Assert.Equal({"*Dealer State", "Ohio", "Texas"}, browser.Options("ddlDealerState"))
        Assert.Equal({"*Tire Model Purchased", "City Cruiser", "Trail Grip"}, browser.Options("ddlTireModel"))
        Assert.Equal({"*Year of Car", "2025", "2024"}, browser.Options("ddlYear"))

        ' The view state is read as base64 UTF-8 text and must hold the GUID and the
        ' UniqueIdentifierID key.
        Dim viewState As String = Encoding.UTF8.GetString(Convert.FromBase64String(browser.Field("__VIEWSTATE")))
        Assert.Contains("6f1c2a52-0c4e-4d55-9a1e-3b8f0e7d1a01", viewState)
        Assert.Contains("UniqueIdentifierID", viewState)
    End Sub

    <Fact>
    Public Sub RedirectsWithoutSignInOrCart()
        Dim browser As New Browser()
        browser.Open("/CydeTec/User/Step2.aspx")
        Assert.Equal("/CydeTec/Login.aspx", browser.Location.AbsolutePath)

        ' A signed-in user can also be sent elsewhere: this one lands on dashboard.aspx instead of
        ' Step2.
        browser.SignIn("carol")
        Assert.Equal("/CydeTec/dashboard.aspx", browser.Location.AbsolutePath)
    End Sub

    <Fact>
    Public Sub DealerChoiceNarrowsFromStateToLocation()
        Dim browser As Browser = SignedIn("alice")

        browser.Post("ddlDealerState", "ddlDealerState", "Ohio")
        Assert.Equal({"*Dealer City", "Columbus", "Dayton"}, browser.Options("ddlCity"))

        browser.Post("ddlCity", "ddlCity", "Columbus", "txtPurchaseDate", "8/1/2026")
        Assert.Equal({"*Dealer Name", "Other", "Tire Town", "Wheel Works"}, browser.Options("ddlDealerName"))

        ' Two locations are listed for Tire Town and none is checked, so the radio list posts no
        ' field.
        browser.Post("ddlDealerName", "ddlDealerName", "Tire Town")
        Assert.Contains(">12 High St<", browser.Html)
        Assert.Contains(">400 Broad St<", browser.Html)
        Assert.Null(browser.Field("rblDealerLocation"))

        browser.Post("ddlDealerName", "ddlDealerName", "Wheel Works")
        ' A single location, ID 3, comes already checked.
        Assert.Equal("3", browser.Field("rblDealerLocation"))

        ' Choosing Other hides the location list entirely.
        browser.Post("ddlDealerName", "ddlDealerName", "Other")
        Assert.DoesNotContain("rblDealerLocation", browser.Html)
    End Sub

    <Fact>
    Public Sub DealerNamesNeedAPurchaseDateAndFollowIt()
        Dim browser As Browser = SignedIn("alice")
        browser.Post("ddlDealerState", "ddlDealerState", "Ohio")

        ' With no date the city choice is refused: a popup names the missing date and the city
        ' goes back to its empty first option.
        browser.Post("ddlCity", "ddlCity", "Dayton")
        Assert.Equal("Purchase Date", PopupTitle(browser))
        Assert.Contains("Missing or invalid 'Date of purchase'.", browser.Html)
        Assert.Equal("", browser.Field("ddlCity"))

        browser.Post("ddlCity", "ddlCity", "Dayton", "txtPurchaseDate", "1/15/2026")
        Assert.Equal({"*Dealer Name", "Dayton Tire"}, browser.Options("ddlDealerName"))

        ' Field values come from the last page, so the date set here stays for the next post:
        ' Dayton with 1/15/2026 lists only Dayton Tire, and with 8/1/2026 it lists Summer Tires as
        ' well.
        browser.Post("ddlCity", "ddlCity", "Columbus", "txtPurchaseDate", "8/1/2026")
        browser.Post("ddlCity", "ddlCity", "Dayton")
        Assert.Equal({"*Dealer Name", "Dayton Tire", "Summer Tires"}, browser.Options("ddlDealerName"))

        ' Clearing the date while choosing a name brings the popup back, but the name choice is
        ' kept.
        browser.Post("ddlDealerName", "ddlDealerName", "Summer Tires", "txtPurchaseDate", "")
        Assert.Equal("Purchase Date", PopupTitle(browser))
        Assert.Equal("Summer Tires", browser.Field("ddlDealerName"))
    End Sub

    <Fact>
    Public Sub TireModelGivesItsSizes()
        Dim browser As Browser = SignedIn("alice")
        browser.Post("ddlTireModel", "ddlTireModel", "Trail Grip")
        Assert.Equal({"*Tire Size Purchased", "225/65R17", "235/60R18"}, browser.Options("ddlTireSize"))
    End Sub

    <Fact>
    Public Sub VehicleYearGivesMakesAndMakeGivesModels()
        Dim browser As Browser = SignedIn("alice")

        browser.Post("ddlYear", "ddlYear", "1")
        Assert.Equal({"*Make of Car(e.g. Ford)", "Ford", "Honda"}, browser.Options("ddlCarMake"))

        browser.Post("ddlCarMake", "ddlCarMake", "1")
        Assert.Equal({"*Model of Car", "Escape", "F-150"}, browser.Options("ddlCarModel"))
    End Sub

    ''' <summary>
    ''' Each bad date with the message it gives: empty, dashes instead of M/d/yyyy, tomorrow, and
    ''' 367 days back.
    ''' </summary>
    Public Shared ReadOnly Property BadPurchaseDates As IEnumerable(Of Object())
        Get
            Return {New Object() {"", "'Date of purchase' is a required entry."},
                    New Object() {"12-01-2026", "'Date of purchase' is not a valid date."},
                    New Object() {DaysFromToday(1), "'Date of purchase' cannot be in the future."},
                    New Object() {DaysFromToday(-367), "'Date of purchase' cannot be more than one year old."}}
        End Get
    End Property

    <Theory>
    <MemberData(NameOf(BadPurchaseDates))>
    Public Sub NextWithMistakesCountsAndListsThem(ByVal purchaseDate As String, ByVal message As String)
        Dim browser As Browser = SignedIn("alice")
        ' Next is pressed with nothing chosen, and the count stays 7 for every date case, so each
        ' date mistake counts as one error.
        browser.Post("", "txtPurchaseDate", purchaseDate, "btnNext.x", "5", "btnNext.y", "5")

        Assert.Equal("Validation Error", PopupTitle(browser))
        Assert.Contains("7 error(s) found.", browser.Html)
        Assert.Contains(message, browser.Html)
        Assert.Contains("There are multiple locations for this dealer.", browser.Html)
    End Sub

    <Fact>
    Public Sub NextWithoutTireOrVehicleListsThem()
        Dim browser As Browser = SignedIn("alice")
        browser.Post("ddlDealerState", "ddlDealerState", "Ohio")
        browser.Post("ddlCity", "ddlCity", "Columbus", "txtPurchaseDate", DaysFromToday(-1))
        browser.Post("ddlDealerName", "ddlDealerName", "Wheel Works")
        ' With a valid date and a one-location dealer, 5 errors remain, two fewer than with
        ' nothing chosen.
        browser.Post("", "btnNext.x", "5", "btnNext.y", "5")

        Assert.Equal("Validation Error", PopupTitle(browser))
        Assert.Contains("5 error(s) found.", browser.Html)
        Assert.Contains("'Tire Model' is a required selection.", browser.Html)
        Assert.Contains("'Model of Car' is a required selection.", browser.Html)
    End Sub

    <Fact>
    Public Sub ValidNextSavesAndGoesToStep3()
        ' This user's cart takes the save, so Next leads to Step3, and reopening Step2 shows the
        ' saved date, dealer and car model.
        Dim browser As Browser = SignedIn("saver")
        NextWithValidSelections(browser)
        Assert.Equal("/CydeTec/User/Step3.aspx", browser.Location.AbsolutePath)

        browser.Open("/CydeTec/User/Step2.aspx")
        Assert.Equal(DaysFromToday(-1), browser.Field("txtPurchaseDate"))
        Assert.Equal("Wheel Works", browser.Field("ddlDealerName"))
        Assert.Equal("2", browser.Field("ddlCarModel"))
    End Sub

    <Fact>
    Public Sub FailedSaveMailsAndShowsThePopup()
        ' For this user the save gives back -1, which shows the Save Page Data popup and mails the
        ' error.
        Dim browser As Browser = SignedIn("broken")
        NextWithValidSelections(browser)

        Assert.Equal("Save Page Data", PopupTitle(browser))
        Assert.NotNull(MailContaining("Stored procedure returned -1."))
    End Sub

    <Fact>
    Public Sub ShowsSavedSelections()
        ' This user's saved cart fills every field on the first page after sign-in, each dependent
        ' list refilled so that its saved value can be selected.
        Dim browser As Browser = SignedIn("bob")

        Assert.Equal("11/20/2026", browser.Field("txtPurchaseDate"))
        Assert.Equal("INV-2002", browser.Field("txtInvoiceNum"))
        Assert.Equal("Ohio", browser.Field("ddlDealerState"))
        Assert.Equal("Columbus", browser.Field("ddlCity"))
        Assert.Equal("Tire Town", browser.Field("ddlDealerName"))
        Assert.Equal("2", browser.Field("rblDealerLocation"))
        Assert.Equal("Trail Grip", browser.Field("ddlTireModel"))
        Assert.Equal("2", browser.Field("ddlTireSize"))
        Assert.Equal("2", browser.Field("ddlYear"))
        Assert.Equal("3", browser.Field("ddlCarMake"))
        Assert.Equal("4", browser.Field("ddlCarModel"))
    End Sub

    <Fact>
    Public Sub UnhandledErrorMailsThePageName()
        Dim browser As Browser = SignedIn("alice")
        ' 99 is not an option of ddlYear, so the page fails with an invalid postback and the
        ' unhandled error is mailed with the page's path.
        browser.Post("ddlYear", "ddlYear", "99")

        Dim mail As String = MailContaining("Invalid postback")
        Assert.NotNull(mail)
        Assert.Contains("CydeTec/User/Step2.aspx", mail)
    End Sub

End Class
