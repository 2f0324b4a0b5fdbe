Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters

    Public Class MembershipPresenter

        Private ReadOnly view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            Me.view = view
        End Sub

        ''' <summary>
        ''' Finds the user by login name, hands the user's information to the view and tells it
        ''' whether the user exists.
        ''' </summary>
        Public Sub GetExistingUserInformation(ByVal loginUser As UserLogin)
            Dim rows As DataTable = Database.Run("GetUserInformation", "@p_LoginName", loginUser.LoginName)

            view.IsExistingUser = rows.Rows.Count > 0
            If rows.Rows.Count > 0 Then
                Dim information As New UserInformation()
                information.UserID = rows.Rows(0)("UserID").ToString()
                view.LoginUserInformation = information
            End If
        End Sub

    End Class

    Public Class Step2Presenter

        Private ReadOnly view As IStep2View

        Public Sub New(ByVal view As IStep2View)
            Me.view = view
        End Sub

        ''' <summary>
        ''' Hands the integer unique identifier of the user with this GUID to the view.
        ''' </summary>
        Public Sub GetUniqueIdentifierID(ByVal userID As String)
            Dim rows As DataTable = Database.Run("GetUniqueIdentifierID", "@p_UserID", userID)
            If rows.Rows.Count > 0 Then
                view.LoginUserUID = CInt(rows.Rows(0)("UniqueIdentifierID"))
            End If
        End Sub

        Public Sub GetDealerStates(ByVal promotionID As Integer)
            view.DealerStates = ListItems("GetDealerStates", "@p_PromotionID", promotionID)
        End Sub

        Public Sub GetDealerCities(ByVal values As Step2Values)
            view.DealerCities = ListItems("GetDealerCities", "@p_PromotionID", values.PromotionID, "@p_DealerState", values.DealerState)
        End Sub

        ''' <summary>
        ''' The names of the dealers in the state and city that take part on the purchase date.
        ''' </summary>
        Public Sub GetDealerNames(ByVal values As Step2Values)
            view.DealerNames = ListItems("GetDealerNames", "@p_PromotionID", values.PromotionID, "@p_DealerState", values.DealerState,
                                         "@p_DealerCity", values.DealerCity, "@p_PurchaseDate", values.PurchaseDate)
        End Sub

        ''' <summary>
        ''' The locations of the dealer name that take part on the purchase date.
        ''' </summary>
        Public Sub GetDealerLocations(ByVal values As Step2Values)
            Dim locations As New List(Of Dealer)
            For Each row As DataRow In Database.Run("GetDealerLocations", "@p_PromotionID", values.PromotionID, "@p_DealerState", values.DealerState,
                                                    "@p_DealerCity", values.DealerCity, "@p_DealerName", values.DealerName,
                                                    "@p_PurchaseDate", values.PurchaseDate).Rows
                Dim location As New Dealer()
                location.DealerID = CInt(row("DealerID"))
                location.DealerDisplay = row("DealerDisplay").ToString()
                locations.Add(location)
            Next

            view.DealerLocations = locations
        End Sub

        Public Sub GetTireModels(ByVal promotionID As Integer)
            view.TireModels = ListItems("GetTireModels", "@p_PromotionID", promotionID)
        End Sub

        Public Sub GetTireSizes(ByVal promotionID As Integer, ByVal tireModel As String)
            view.TireSizes = ListItems("GetTireSizes", "@p_PromotionID", promotionID, "@p_TireModel", tireModel)
        End Sub

        Public Sub GetVehicleYears(ByVal promotionID As Integer)
            view.VehicleYears = ListItems("GetVehicleYears", "@p_PromotionID", promotionID)
        End Sub

        Public Sub GetVehicleMakes(ByVal promotionID As Integer, ByVal yearID As Integer)
            view.VehicleMakes = ListItems("GetVehicleMakes", "@p_PromotionID", promotionID, "@p_VehicleYearID", yearID)
        End Sub

        Public Sub GetVehicleModels(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
            view.VehicleModels = ListItems("GetVehicleModels", "@p_PromotionID", promotionID, "@p_VehicleMakeID", makeID, "@p_VehicleYearID", yearID)
        End Sub

        ''' <summary>
        ''' Saves the values to their cart and hands the result to the view: the cart's ID, or -1
        ''' when there is no such cart.
        ''' </summary>
        Public Sub SaveData(ByVal values As Step2Values)
            Dim rows As DataTable = Database.Run("SaveStep2Data", "@p_CartID", values.CartID, "@p_DealerID", values.DealerID,
                                                 "@p_DealerNameOther", values.DealerNameOther, "@p_InvoiceNumber", values.InvoiceNumber,
                                                 "@p_PurchaseDate", values.PurchaseDate, "@p_TireSizeID", values.TireSizeID,
                                                 "@p_TireModelOther", values.TireModelOther, "@p_TireSizeOther", values.TireSizeOther,
                                                 "@p_VehicleYearID", values.VehicleYearID, "@p_VehicleMakeID", values.VehicleMakeID,
                                                 "@p_VehicleModelID", values.VehicleModelID)
            view.SaveCartID = CInt(rows.Rows(0)("CartID"))
        End Sub

        ''' <summary>
        ''' Hands the values saved in the cart to the view, after filling the lists they are chosen
        ''' in. A cart saved without a dealer of the promotion gives empty values.
        ''' </summary>
        Public Sub LoadSavedData(ByVal promotionID As Integer, ByVal cartID As Integer)
            Dim values As New Step2Values()
            Dim rows As DataTable = Database.Run("GetStep2SavedData", "@p_PromotionID", promotionID, "@p_CartID", cartID)

            If rows.Rows.Count > 0 Then
                Dim row As DataRow = rows.Rows(0)
                values.CartID = CInt(row("CartID"))
                values.PromotionID = promotionID
                values.DealerID = CInt(row("DealerID"))
                values.DealerState = row("DealerState").ToString()
                values.DealerCity = row("DealerCity").ToString()
                values.DealerName = row("DealerName").ToString()
                values.InvoiceNumber = row("InvoiceNumber").ToString()
                values.PurchaseDate = CDate(row("PurchaseDate"))
                values.TireModelOther = row("TireModelOther").ToString()
                values.TireSizeOther = row("TireSizeOther").ToString()
                values.VehicleYearID = CInt(row("VehicleYearID"))
                values.VehicleMakeID = CInt(row("VehicleMakeID"))
                values.VehicleModelID = CInt(row("VehicleModelID"))

                GetDealerCities(values)
                GetDealerNames(values)
                GetDealerLocations(values)
                GetTireSizes(promotionID, values.TireModelOther)
                GetVehicleMakes(promotionID, values.VehicleYearID)
                GetVehicleModels(promotionID, values.VehicleMakeID, values.VehicleYearID)
            End If

            view.SavedData = values
        End Sub

        ''' <summary>
        ''' The rows of a stored procedure that selects Value and Text, as list items.
        ''' </summary>
        Private Shared Function ListItems(ByVal procedureName As String, ByVal ParamArray nameValuePairs() As Object) As List(Of GenericListItem)
            Dim items As New List(Of GenericListItem)
            For Each row As DataRow In Database.Run(procedureName, nameValuePairs).Rows
                Dim item As New GenericListItem()
                item.Value = row("Value").ToString()
                item.Text = row("Text").ToString()
                items.Add(item)
            Next

            Return items
        End Function

    End Class

End Namespace
