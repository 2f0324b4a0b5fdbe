Namespace MinoLix.Web.BusinessObjects

    ''' <summary>
    ''' One item of a drop-down list: the value posted back and the text shown.
    ''' </summary>
    Public Class GenericListItem
        Public Property Value As String
        Public Property Text As String
    End Class

    ''' <summary>
    ''' One dealer location of a dealer name.
    ''' </summary>
    Public Class Dealer
        Public Property DealerID As Integer
        Public Property DealerDisplay As String
    End Class

    Public Class Promotion
    End Class

    Public Class UserInformation
        ''' <summary>
        ''' The user's GUID.
        ''' </summary>
        Public Property UserID As String
    End Class

    Public Class UserLogin
        Public Enum Status
            Success
        End Enum

        Public Property LoginName As String
        Public Property LoginStatus As Status
    End Class

    ''' <summary>
    ''' The values of step 2, as the stored procedures take and return them.
    ''' </summary>
    Public Class Step2Values
        Public Property CartID As Integer
        Public Property PromotionID As Integer
        Public Property DealerState As String
        Public Property DealerCity As String
        Public Property DealerName As String
        Public Property DealerID As Integer
        Public Property DealerNameOther As String
        Public Property InvoiceNumber As String
        Public Property PurchaseDate As DateTime
        Public Property TireSizeID As Nullable(Of Integer)
        Public Property TireModelOther As String
        Public Property TireSizeOther As String
        Public Property VehicleYearID As Integer
        Public Property VehicleMakeID As Integer
        Public Property VehicleModelID As Integer
    End Class

End Namespace
