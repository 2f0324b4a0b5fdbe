' Collects the second step of a claim for a logged-in user: the purchase date and invoice number,
' the dealer (chosen by state, then city, then name, then location), the tire model and size, and
' the vehicle (chosen by year, then make, then model). The page acts as the view for a
' MembershipPresenter and a Step2Presenter, which are created at Init and are handed data back
' through the write-only properties. Those properties rebuild the dropdowns or copy values into
' fields. On the first load it looks up the user, fills the top-level lists and restores earlier
' selections for the profile's cart. Each dropdown change clears the lists that depend on it and
' asks the presenter for the next level. The Next button validates, builds a Step2Values, saves it
' through the presenter and moves on to Step3 only when SaveCartID has replaced the -1 sentinel.
Imports MinoLix.Web
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Presenters
Imports MinoLix.Web.Views
Imports System.Configuration
Imports System.Globalization
Imports System.Web
Imports System.Web.SessionState
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class CydeTec_User_Step2
    Inherits MinoLix.Web.UI.BasePage
    Implements IStep2View, IMembershipView, IRequiresSessionState

#Region "Class Level Variables"

    ''' <summary>
    ''' Only the SaveCartID setter changes this. Because the page object is rebuilt for every
    ''' request, it is -1 again at the start of each postback, so after SavePageData a value still
    ''' at -1 tells btnNext_Click the save did not report back.
    ''' </summary>
    Private _saveCartID As Integer = -1
    ''' <summary>
    ''' Both presenters receive the page itself in CydeTec_User_Step2_Init, so they exist before
    ''' Load and the event handlers use them.
    ''' </summary>
    Private membershipPresenter As MembershipPresenter
    Private step2Presenter As Step2Presenter
    Private _isExistingUser As Boolean
    ''' <summary>
    ''' Cache for UserID. The property falls back to ViewState when this is empty, which keeps the
    ''' value across postbacks.
    ''' </summary>
    Private _userID As String

    ''' <summary>
    ''' These three caches treat 0 as "not read yet", so their getters go to ViewState until a
    ''' non-zero value is held.
    ''' </summary>
    Private _cartID As Integer
    Private _uniqueIdentifierID As Integer
    Private _promotionID As Integer


#End Region

#Region " Public Properties "

    ''' <summary>
    ''' A Nothing value leaves UserID as it was. Otherwise the ID goes through the UserID setter, so
    ''' it is also written to ViewState.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As UserInformation Implements IMembershipView.LoginUserInformation
        Set(ByVal value As UserInformation)
            If value IsNot Nothing Then
                UserID = value.UserID
            End If
        End Set
    End Property

    Public WriteOnly Property LoginResult() As UserLogin Implements IMembershipView.LoginResult
        Set(ByVal value As UserLogin)

        End Set
    End Property

    Public WriteOnly Property IsExistingUser() As Boolean Implements IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    ''' <summary>
    ''' Routed through UniqueIdentifierID so the value is stored in ViewState rather than only in
    ''' the field.
    ''' </summary>
    Public WriteOnly Property LoginUserUID() As Integer Implements IMembershipView.LoginUserUID
        Set(ByVal value As Integer)
            Me.UniqueIdentifierID = value
        End Set
    End Property

    ''' <summary>
    ''' Every list setter below follows this rebuild. Clear the items, add a prompt with an empty
    ''' value so it sits at index 0, bind the GenericListItem Value/Text pairs, then select index 0.
    ''' The change handlers and ValidatePageData read index 0 as "nothing chosen".
    ''' </summary>
    Public WriteOnly Property VehicleMakes() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.VehicleMakes
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlCarMake.Items.Clear()
            ddlCarMake.Items.Add(New System.Web.UI.WebControls.ListItem("*Make of Car(e.g. Ford)", String.Empty))
            ddlCarMake.DataSource = value
            ddlCarMake.DataValueField = "Value"
            ddlCarMake.DataTextField = "Text"
            ddlCarMake.DataBind()
            ddlCarMake.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Same rebuild as VehicleMakes, for the model list that ddlCarMake_SelectedIndexChanged clears
    ''' before asking for models.
    ''' </summary>
    Public WriteOnly Property VehicleModels() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.VehicleModels
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlCarModel.Items.Clear()
            ddlCarModel.Items.Add(New System.Web.UI.WebControls.ListItem("*Model of Car", String.Empty))
            ddlCarModel.DataSource = value
            ddlCarModel.DataValueField = "Value"
            ddlCarModel.DataTextField = "Text"
            ddlCarModel.DataBind()
            ddlCarModel.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Same rebuild, for the year list at the top of the vehicle cascade. LoadPageData requests it
    ''' on first load.
    ''' </summary>
    Public WriteOnly Property VehicleYears() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.VehicleYears
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlYear.Items.Clear()
            ddlYear.Items.Add(New System.Web.UI.WebControls.ListItem("*Year of Car", String.Empty))
            ddlYear.DataSource = value
            ddlYear.DataValueField = "Value"
            ddlYear.DataTextField = "Text"
            ddlYear.DataBind()
            ddlYear.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Same rebuild, for the state list at the top of the dealer cascade.
    ''' </summary>
    Public WriteOnly Property DealerStates() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerStates
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlDealerState.Items.Clear()
            ddlDealerState.Items.Add(New System.Web.UI.WebControls.ListItem("*Dealer State", String.Empty))
            ddlDealerState.DataSource = value
            ddlDealerState.DataValueField = "Value"
            ddlDealerState.DataTextField = "Text"
            ddlDealerState.DataBind()
            ddlDealerState.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Same rebuild, for the city list below the state list.
    ''' </summary>
    Public WriteOnly Property DealerCities() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerCities
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlCity.Items.Clear()
            ddlCity.Items.Add(New System.Web.UI.WebControls.ListItem("*Dealer City", String.Empty))
            ddlCity.DataSource = value
            ddlCity.DataValueField = "Value"
            ddlCity.DataTextField = "Text"
            ddlCity.DataBind()
            ddlCity.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Same rebuild, for the dealer-name list below the city list.
    ''' </summary>
    Public WriteOnly Property DealerNames() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerNames
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlDealerName.Items.Clear()
            ddlDealerName.Items.Add(New System.Web.UI.WebControls.ListItem("*Dealer Name", String.Empty))
            ddlDealerName.DataSource = value
            ddlDealerName.DataValueField = "Value"
            ddlDealerName.DataTextField = "Text"
            ddlDealerName.DataBind()
            ddlDealerName.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Unlike the dropdowns, no prompt item is added. The radio list therefore has SelectedIndex -1
    ''' until the user picks or a single entry is preselected, and ValidatePageData reports that
    ''' case. Each item's value is the DealerID and its text is the DealerDisplay.
    ''' </summary>
    Public WriteOnly Property DealerLocations() As System.Collections.Generic.List(Of BusinessObjects.Dealer) Implements IStep2View.DealerLocations
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.Dealer))
            rblDealerLocation.Items.Clear()
            rblDealerLocation.DataSource = value
            rblDealerLocation.DataValueField = "DealerID"
            rblDealerLocation.DataTextField = "DealerDisplay"
            rblDealerLocation.DataBind()

            ' By default, assume that the dealers is visible.
            rblDealerLocation.Visible = True

            ' If only 1 dealers is returned set it as the default, 
            ' otherwise allow the user to choose
            If value.Count = 1 Then
                ' With one location there is nothing to choose, so it is preselected and
                ' SavePageData can read its DealerID.
                rblDealerLocation.Items(0).Selected = True

                ' The dealer name begins with Other and there is only one dealer
                ' associated with the dealer name, this means that the only option
                ' for this dealer name is the option 'Other'. Therefore, hide
                ' the dealer location radio button.
                If rblDealerLocation.Items(0).Text.ToLower.StartsWith("other") Then
                    ' The text comparison is on the lower-cased text, so a single entry whose text
                    ' begins with "Other" or "OTHER" is also hidden.
                    rblDealerLocation.Visible = False
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rebuild, for the tire-model list that ddlTireModel_SelectedIndexChanged uses to load
    ''' sizes.
    ''' </summary>
    Public WriteOnly Property TireModels() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.TireModels
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlTireModel.Items.Clear()
            ddlTireModel.Items.Add(New System.Web.UI.WebControls.ListItem("*Tire Model Purchased", String.Empty))
            ddlTireModel.DataSource = value
            ddlTireModel.DataValueField = "Value"
            ddlTireModel.DataTextField = "Text"
            ddlTireModel.DataBind()

            ' Puts the list back on the prompt, so ddlTireSize stays empty until a model is
            ' chosen.
            ddlTireModel.SelectedIndex = 0
        End Set
    End Property


    ''' <summary>
    ''' Same rebuild, for the tire-size list that depends on the selected model.
    ''' </summary>
    Public WriteOnly Property TireSizes() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.TireSizes
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
            ddlTireSize.Items.Clear()
            ddlTireSize.Items.Add(New System.Web.UI.WebControls.ListItem("*Tire Size Purchased", String.Empty))
            ddlTireSize.DataSource = value
            ddlTireSize.DataValueField = "Value"
            ddlTireSize.DataTextField = "Text"
            ddlTireSize.DataBind()
            ddlTireSize.SelectedIndex = 0
        End Set
    End Property

    ''' <summary>
    ''' Not part of either view interface. It selects a model by value and then rebinds the list
    ''' with its current DataTextField.
    ''' </summary>
    Public WriteOnly Property TireModel() As String
        Set(ByVal value As String)
            ddlTireModel.SelectedValue = value
            ddlTireModel.DataTextField = "Text"
            ddlTireModel.DataBind()
        End Set
    End Property

    ''' <summary>
    ''' The only writer of _saveCartID, and so the only way btnNext_Click can see anything other
    ''' than -1.
    ''' </summary>
    Public WriteOnly Property SaveCartID() As Integer Implements IStep2View.SaveCartID
        Set(ByVal value As Integer)
            _saveCartID = value
        End Set
    End Property

    ''' <summary>
    ''' Restores earlier answers only when both IDs are positive. For example, a CartID of 12 with a
    ''' DealerID of 0 is ignored, and the lists stay on their prompts.
    ''' </summary>
    Public WriteOnly Property SavedData() As BusinessObjects.Step2Values Implements IStep2View.SavedData
        Set(ByVal value As BusinessObjects.Step2Values)
            If value.CartID > 0 AndAlso value.DealerID > 0 Then
                DisplaySavedSelections(value)
            End If
        End Set
    End Property

    Public WriteOnly Property Promotions() As System.Collections.Generic.List(Of BusinessObjects.Promotion) Implements IMembershipView.Promotions

        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.Promotion))

        End Set
    End Property

    Public WriteOnly Property SoccerLeagues() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.SoccerLeagues
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))

        End Set
    End Property

    Public WriteOnly Property DealerBrands() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep2View.DealerBrands
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))

        End Set
    End Property

    ''' <summary>
    ''' In VB, comparing with "" is also true for Nothing, so the first read after a postback pulls
    ''' the value from ViewState. If ViewState has no entry, Nothing is returned.
    ''' </summary>
    Public Property UserID() As String Implements MinoLix.Web.Views.IMembershipView.UserID
        Get
            If _userID = "" Then
                _userID = ViewState("UserID")
            End If

            Return _userID
        End Get
        Set(ByVal value As String)
            _userID = value
            ViewState("UserID") = value
        End Set
    End Property

    ''' <summary>
    ''' The ViewState value is an Object that is converted implicitly, so a missing entry gives 0.
    ''' The field then stays 0 and ViewState is checked again on the next read.
    ''' </summary>
    Public Property CartID() As Integer
        Get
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

    ''' <summary>
    ''' Same ViewState fallback as CartID. LoginUserUID writes it through the setter.
    ''' </summary>
    Public Property UniqueIdentifierID() As Integer
        Get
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

    ''' <summary>
    ''' Same ViewState fallback. Load sets it from the profile, and every presenter lookup on this
    ''' page is scoped by it.
    ''' </summary>
    Public Property PromotionID() As Integer
        Get
            If _promotionID = 0 Then
                _promotionID = ViewState("PromotionID")
            End If

            Return _promotionID
        End Get
        Set(ByVal value As Integer)
            _promotionID = value
            ViewState("PromotionID") = value
        End Set
    End Property

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Tags the diagnostics context with this page's path before sending the server's last error,
    ''' so the email identifies where the failure happened.
    ''' </summary>
    Protected Sub CydeTec_User_Step2_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Dim objErr As Exception

        objErr = Server.GetLastError()

        Diagnostics.CurrentContext.PageName = "CydeTec/User/Step2.aspx"
        Diagnostics.CurrentContext.SendErrorEmail(objErr)
    End Sub

    Protected Sub CydeTec_User_Step2_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.membershipPresenter = New MembershipPresenter(Me)
        Me.step2Presenter = New Step2Presenter(Me)
    End Sub

    ''' <summary>
    ''' The order in Load is: authentication check, optional "adr" override, cart and promotion from
    ''' the profile, then the first-load data. An unauthenticated request is redirected to Login and
    ''' the request is completed.
    ''' </summary>
    Protected Sub CydeTec_User_Step2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The decoded site name is joined to the suffix directly, with nothing added between them.
        Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("CydeTecWebSiteName")) & "Vehicle and Tire Info"

        If Request.IsAuthenticated Then
            ' "adr=1" stores "True" and any other non-empty value stores "False". When the
            ' parameter is absent, the session value is left alone.
            If Not String.IsNullOrEmpty(Request.QueryString("adr")) Then
                Session("useroverridden") = If(Request.QueryString("adr") = "1", "True", "False")
            End If

            ' Redirect with False does not end this method. The promotion check and LoadPageData
            ' still run in this request, even when the user is being sent to the dashboard.
            If Profile.CartID > 0 Then
                CartID = Profile.CartID
            Else
                HttpContext.Current.Response.Redirect("~/CydeTec/dashboard.aspx", False)
            End If
            If Profile.PromotionID > 0 Then
                PromotionID = Profile.PromotionID
            Else
                HttpContext.Current.Response.Redirect("~/CydeTec/dashboard.aspx", False)
            End If
            ' On a postback the lists are not reloaded. Their items stay in the controls between
            ' requests, and the change handlers refill only the levels below the one that changed.
            If Page.IsPostBack Then
                ' Ignore the postback.
            Else
                LoadPageData()
            End If

        Else
            'Redirect to login page
            HttpContext.Current.Response.Redirect("~/CydeTec/Login.aspx", False)
            'stop processing request
            HttpContext.Current.ApplicationInstance.CompleteRequest()
        End If

    End Sub

    ''' <summary>
    ''' City, dealer name and location all depend on the state, so they are emptied before anything
    ''' is reloaded. Choosing the prompt (index 0) leaves them empty.
    ''' </summary>
    Protected Sub ddlDealerState_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlDealerState.SelectedIndexChanged
        ddlCity.Items.Clear()
        ddlDealerName.Items.Clear()
        rblDealerLocation.Items.Clear()

        If ddlDealerState.SelectedIndex > 0 Then
            LoadDealerCities()
        End If

    End Sub

    ''' <summary>
    ''' Dealer names and locations depend on the city and are cleared first. Names are reloaded only
    ''' for a real city.
    ''' </summary>
    Protected Sub ddlCity_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlCity.SelectedIndexChanged
        ddlDealerName.Items.Clear()
        rblDealerLocation.Items.Clear()

        If ddlCity.SelectedIndex > 0 Then
            LoadDealerNames()
        End If

    End Sub


    ''' <summary>
    ''' Locations depend on the dealer name. Choosing the prompt leaves the radio list empty, and
    ''' ValidatePageData then reports the dealer as missing.
    ''' </summary>
    Protected Sub ddlDealerName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlDealerName.SelectedIndexChanged
        rblDealerLocation.Items.Clear()

        If ddlDealerName.SelectedIndex > 0 Then
            LoadDealerLocations()
        End If
    End Sub


    ''' <summary>
    ''' Sizes depend on the model, so the size list is emptied and refilled only for a real model.
    ''' </summary>
    Protected Sub ddlTireModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlTireModel.SelectedIndexChanged
        ddlTireSize.Items.Clear()

        If ddlTireModel.SelectedIndex > 0 Then
            LoadTireSizes()
        End If
    End Sub

    ''' <summary>
    ''' Make and model depend on the year and are cleared first. A non-numeric year value is skipped
    ''' by TryParse rather than raising an error.
    ''' </summary>
    Protected Sub ddlYear_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlYear.SelectedIndexChanged
        ddlCarMake.Items.Clear()
        ddlCarModel.Items.Clear()

        ' Only perform the search if a non-blank option is selected.
        Dim yearID As Integer
        If (ddlYear.SelectedIndex > 0) AndAlso (Integer.TryParse(ddlYear.SelectedValue, yearID)) Then
            LoadVehicleMakeData(yearID)
        End If
    End Sub

    Protected Sub ddlCarMake_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlCarMake.SelectedIndexChanged
        ddlCarModel.Items.Clear()

        Dim makeID As Integer
        If (ddlCarMake.SelectedIndex > 0) AndAlso (Integer.TryParse(ddlCarMake.SelectedValue, makeID)) Then
            ' The year is parsed with Integer.Parse. Because the make list is emptied whenever the
            ' year changes and refilled only after a year parses, a make can only be chosen while
            ' ddlYear holds a numeric value.
            LoadVehicleModelData(Me.PromotionID, makeID, Integer.Parse(ddlYear.SelectedValue))
        End If
    End Sub


    ''' <summary>
    ''' The steps run in this order: validate, save, then check whether the save reported a cart ID.
    ''' Failing validation shows its own popup and nothing is saved.
    ''' </summary>
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If ValidatePageData() Then
            SavePageData()

            ' The value is still -1, so SaveCartID was not set during SaveData. The error is
            ' emailed and shown, and the user stays on this page.
            If _saveCartID = -1 Then
                Dim objErr As New Exception("Stored procedure returned -1.")
                Diagnostics.CurrentContext.SendErrorEmail(objErr)

                Dim sMessage As String
                sMessage = "An error occurred while attempting to save the page data."
                ModalPopup.ShowPopup(GenericPopup.PopUpButton.OK, GenericPopup.PopUpIcon.Failure_4, GenericPopup.PopUpWidth.Width1, "Save Page Data", sMessage, String.Empty, String.Empty)
            Else
                ' SubmissionID is reset to 0 and the profile is saved before moving to Step3.
                Profile.SubmissionID = 0
                Profile.Save()

                ' Unlike the redirects in Load, this one is followed by CompleteRequest, so the
                ' remaining pipeline events for this request are skipped.
                HttpContext.Current.Response.Redirect("~/CydeTec/User/Step3.aspx", False)
                HttpContext.Current.ApplicationInstance.CompleteRequest()
            End If
        End If
    End Sub

#End Region

#Region "Subroutines"

    ''' <summary>
    ''' Every rule is checked so one popup lists all problems. The count is prepended when shown;
    ''' for example, two failures display "2 error(s) found.&lt;br /&gt;Please correct...". It
    ''' returns True only when the count is zero.
    ''' </summary>
    Protected Function ValidatePageData() As Boolean
        Dim iErrorCount As Integer = 0
        ' The text starts with a space because the error count is placed in front of it when the
        ' popup is shown.
        Dim sErrorMessage As New System.Text.StringBuilder(" error(s) found.<br />Please correct the following item(s) and try again:<br /><hr />")
        Dim purchaseDate As DateTime

        If String.IsNullOrEmpty(txtPurchaseDate.Text) Then
            sErrorMessage.Append("'Date of purchase'").Append(" is a required entry.<br />")
            iErrorCount += 1
        Else
            ' The date must match M/d/yyyy exactly, parsed with the current culture because the
            ' provider is Nothing. The date range checks below run only for text that parses.
            If (DateTime.TryParseExact(txtPurchaseDate.Text, "M/d/yyyy", Nothing, DateTimeStyles.None, purchaseDate)) Then
                ' Do not allow the date to be in the future.
                If purchaseDate > DateTime.Today Then
                    sErrorMessage.Append("'Date of purchase' cannot be in the future.")
                    iErrorCount += 1
                End If

                ' Verify the date entered is not more than a year old.
                If purchaseDate < DateTime.Today.AddYears(-1) Then
                    sErrorMessage.Append("'Date of purchase' cannot be more than one year old.")
                    iErrorCount += 1
                End If
            Else
                sErrorMessage.Append("'Date of purchase'").Append(" is not a valid date. Valid format is MM/DD/YYYY.<br />")
                iErrorCount += 1
            End If
        End If

        ' With no location chosen, a list of exactly one item gets the "required" text. Any other
        ' count, including zero after a reset above it, gets the multiple-locations text.
        If rblDealerLocation.SelectedIndex = -1 Then
            If rblDealerLocation.Items.Count = 1 Then
                sErrorMessage.Append("'Dealer'").Append(" is a required selection.<br />")
            Else
                sErrorMessage.Append("There are multiple locations for this dealer. Please choose the location of the dealer where your tire purchase was made.")
            End If
            iErrorCount += 1
        End If

        ' Index 0 is each list's prompt, and a list emptied by a reset above it has no selection
        ' (-1). SavePageData reads all five of these lists.
        If ddlTireModel.SelectedIndex < 1 Then
            sErrorMessage.Append("'Tire Model'").Append(" is a required selection.<br />")
            iErrorCount += 1
        End If

        If ddlTireSize.SelectedIndex < 1 Then
            sErrorMessage.Append("'Tire Size'").Append(" is a required selection.<br />")
            iErrorCount += 1
        End If

        If ddlYear.SelectedIndex < 1 Then
            sErrorMessage.Append("'Year of Car'").Append(" is a required selection.<br />")
            iErrorCount += 1
        End If

        If ddlCarMake.SelectedIndex < 1 Then
            sErrorMessage.Append("'Make of Car'").Append(" is a required selection.<br />")
            iErrorCount += 1
        End If

        If ddlCarModel.SelectedIndex < 1 Then
            sErrorMessage.Append("'Model of Car'").Append(" is a required selection.<br />")
            iErrorCount += 1
        End If

        ' The popup is the only feedback. Returning False is what stops btnNext_Click from calling
        ' SavePageData.
        If (iErrorCount > 0) Then
            ModalPopup.ShowPopup(GenericPopup.PopUpButton.OK, GenericPopup.PopUpIcon.Failure_4, GenericPopup.PopUpWidth.Width1, "Validation Error", iErrorCount.ToString & sErrorMessage.ToString, String.Empty, String.Empty)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Runs only on the first, non-postback load. The top-level lists are requested before
    ''' LoadSavedData, so the saved values can be matched against filled state, tire-model and year
    ''' lists.
    ''' </summary>
    Protected Sub LoadPageData()
        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadPageData", String.Empty)

        ' Use the presenter layer to return the user data
        Dim loginUser As New UserLogin
        ' A UserLogin is built from the authenticated identity name and marked as successful, so
        ' the existing-user lookup runs for the person already signed in.
        loginUser.LoginName = User.Identity.Name
        loginUser.LoginStatus = UserLogin.Status.Success
        membershipPresenter.GetExistingUserInformation(loginUser)

        ' Get the UniqueIdentifierID and pass in the UserID (GUID value).
        step2Presenter.GetUniqueIdentifierID(Me.UserID)
        step2Presenter.GetDealerStates(PromotionID)
        step2Presenter.GetTireModels(PromotionID)
        step2Presenter.GetVehicleYears(PromotionID)

        ' Check for previous selections.
        step2Presenter.LoadSavedData(PromotionID, CartID)
    End Sub

    ''' <summary>
    ''' Assumes ValidatePageData has just passed. The Integer.Parse and DateTime.Parse calls below
    ''' rely on a chosen location, real selections in the vehicle lists, and a parseable date.
    ''' </summary>
    Protected Sub SavePageData()
        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "SavePageData", String.Empty)

        ' Create a business object that matches the stored procedure that will be used.
        Dim pageData As New Step2Values

        ' CartID comes from the profile in Load, or from ViewState on a postback.
        pageData.CartID = CartID

        ' Get the values from the dropdown boxes.
        pageData.DealerState = ddlDealerState.SelectedValue
        pageData.DealerCity = ddlCity.SelectedValue

        pageData.DealerName = ddlDealerName.SelectedValue

        ' Get the Dealer ID rather than the name.
        pageData.DealerID = Integer.Parse(rblDealerLocation.SelectedValue)

        ' Due to location constraints we disable the "other" tag so that the stored procedure
        ' is using the pre-determined location ID values.
        pageData.DealerNameOther = String.Empty

        ' Get the invoice number.
        pageData.InvoiceNumber = txtInvoiceNum.Text.Trim()

        ' DateTime.Parse also uses the current culture, so text that passed the exact M/d/yyyy
        ' check gives the same date here.
        pageData.PurchaseDate = DateTime.Parse(txtPurchaseDate.Text.Trim())

        ' TireSizeID is saved as null, and the size travels only as text in TireSizeOther.
        pageData.TireSizeID = Nothing

        ' Save the model name therefore blanking the tire ID.
        pageData.TireModelOther = ddlTireModel.SelectedItem.Text

        ' The tire model and size are saved by their display text, not their IDs.
        ' DisplaySavedSelections matches them back by text for the same reason.
        pageData.TireSizeOther = ddlTireSize.SelectedItem.Text

        ' Set the Car Year, Make and Model
        pageData.VehicleYearID = Integer.Parse(ddlYear.SelectedValue)
        ' Make and model IDs come from the list values. Validation has already ruled out the empty
        ' prompt.
        pageData.VehicleMakeID = Integer.Parse(ddlCarMake.SelectedValue)
        pageData.VehicleModelID = Integer.Parse(ddlCarModel.SelectedValue)

        step2Presenter.SaveData(pageData)
    End Sub

    ''' <summary>
    ''' Called from SavedData, and fills the controls from a saved Step2Values. The dealer and
    ''' vehicle lists are selected by value, while the tire lists are selected by text.
    ''' </summary>
    Protected Sub DisplaySavedSelections(ByVal selections As BusinessObjects.Step2Values)
        ' Get the purchase date and invoice number
        txtPurchaseDate.Text = selections.PurchaseDate.ToShortDateString
        txtInvoiceNum.Text = selections.InvoiceNumber

        ' Set the values for the dropdown lists.
        ddlDealerState.SelectedValue = selections.DealerState

        ddlCity.SelectedValue = selections.DealerCity

        ddlDealerName.SelectedValue = selections.DealerName

        ' The DealerID integer is converted implicitly to the string value of the radio item.
        rblDealerLocation.SelectedValue = selections.DealerID

        ' When the saved text is not in the list, the current selection is kept unchanged.
        If ddlTireModel.Items.FindByText(selections.TireModelOther) IsNot Nothing Then
            ' A DropDownList cannot render with two items marked Selected, so the current item is
            ' deselected before the saved one is marked.
            If ddlTireModel.SelectedIndex >= 0 Then
                ' Make sure to first clear the selection.
                ddlTireModel.Items(ddlTireModel.SelectedIndex).Selected = False
            End If

            ddlTireModel.Items.FindByText(selections.TireModelOther).Selected = True
        End If

        ' Same text match and deselect-first step for the tire size list.
        If ddlTireSize.Items.FindByText(selections.TireSizeOther) IsNot Nothing Then
            If ddlTireSize.SelectedIndex >= 0 Then
                ' Make sure to first clear the selection.
                ddlTireSize.Items(ddlTireSize.SelectedIndex).Selected = False
            End If

            ddlTireSize.Items.FindByText(selections.TireSizeOther).Selected = True
        End If

        ' Set the drop downs for the car information.
        ddlYear.SelectedValue = selections.VehicleYearID

        ' The IDs are converted to strings because list item values are text.
        ddlCarMake.SelectedValue = selections.VehicleMakeID.ToString

        ddlCarModel.SelectedValue = selections.VehicleModelID.ToString

    End Sub

#End Region

#Region "Data Subroutines"

    ''' <summary>
    ''' Cities depend only on the chosen state and the promotion.
    ''' </summary>
    Protected Sub LoadDealerCities()
        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadDealerCities", String.Empty)

        ' Create a business object that matches the stored procedure that will be used.
        Dim pageData As New Step2Values()

        ' Get the Dealer State from the dropdown
        pageData.DealerState = ddlDealerState.SelectedValue
        pageData.PromotionID = Me.PromotionID

        step2Presenter.GetDealerCities(pageData)
    End Sub

    ''' <summary>
    ''' Dealer names also depend on the purchase date. The date is read with the culture-aware
    ''' TryParse, which is looser than the exact format used by ValidatePageData.
    ''' </summary>
    Protected Sub LoadDealerNames()
        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadDealerNames", String.Empty)

        ' Create a business object that matches the stored procedure that will be used.
        Dim pageData As New Step2Values()

        ' Get the Dealer State and city from the dropdown.
        pageData.DealerState = ddlDealerState.SelectedValue
        pageData.DealerCity = ddlCity.SelectedValue
        pageData.PromotionID = Me.PromotionID

        Dim purchaseDate As DateTime
        If (DateTime.TryParse(txtPurchaseDate.Text, purchaseDate)) Then
            pageData.PurchaseDate = purchaseDate
            step2Presenter.GetDealerNames(pageData)
        Else
            ' Without a usable date the city goes back to the prompt. The user has to enter the
            ' date and then pick the city again, which fires this method once more.
            ddlCity.SelectedIndex = 0
            ModalPopup.ShowPopup(GenericPopup.PopUpButton.OK, GenericPopup.PopUpIcon.Failure_4, GenericPopup.PopUpWidth.Width1, "Purchase Date", "Missing or invalid 'Date of purchase'.", String.Empty, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same state, city, name and date inputs as LoadDealerNames. Here a bad date only
    ''' shows the popup, and the dealer-name selection is kept.
    ''' </summary>
    Protected Sub LoadDealerLocations()
        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadDealerLocations", String.Empty)
        ' Create a business object that matches the stored procedure that will be used.
        Dim pageData As New Step2Values()

        pageData.DealerState = ddlDealerState.SelectedValue
        pageData.DealerCity = ddlCity.SelectedValue
        pageData.DealerName = ddlDealerName.SelectedValue
        pageData.PromotionID = Me.PromotionID

        Dim purchaseDate As DateTime
        If (DateTime.TryParse(txtPurchaseDate.Text, purchaseDate)) Then
            pageData.PurchaseDate = purchaseDate
            step2Presenter.GetDealerLocations(pageData)
        Else
            ModalPopup.ShowPopup(GenericPopup.PopUpButton.OK, GenericPopup.PopUpIcon.Failure_4, GenericPopup.PopUpWidth.Width1, "Purchase Date", "Missing or invalid 'Date of purchase'.", String.Empty, String.Empty)
        End If

    End Sub

    Protected Sub LoadTireSizes()
        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadTireSizes", String.Empty)
        ' The model's list value is passed through as text, without parsing.
        step2Presenter.GetTireSizes(PromotionID, ddlTireModel.SelectedValue)
    End Sub

    Protected Sub LoadVehicleMakeData(ByVal yearID As Integer)
        Dim parameters As String = String.Empty

        ' Produces trace text of the form "yearID=" followed by the year ID, for example "yearID=5".
        parameters = "yearID=" & yearID.ToString()

        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadVehicleMakeData", parameters)
        step2Presenter.GetVehicleMakes(Me.PromotionID, yearID)
    End Sub

    ''' <summary>
    ''' VB names ignore case, so promotionID here is the parameter, not the page's PromotionID
    ''' property. The caller passes Me.PromotionID, so the two agree.
    ''' </summary>
    Protected Sub LoadVehicleModelData(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
        Dim parameters As String = String.Empty

        ' For promotion 3, make 7 and year 5, the trace text is "promotionID=3;makeID=7;yearID=5".
        parameters = "promotionID=" & promotionID.ToString()
        parameters = parameters & ";makeID=" & makeID.ToString()
        parameters = parameters & ";yearID=" & yearID.ToString()

        Diagnostics.CurrentContext.AddTraceInfo([GetType].Name, "LoadVehicleModelData", parameters)
        step2Presenter.GetVehicleModels(promotionID, makeID, yearID)
    End Sub

#End Region

End Class
