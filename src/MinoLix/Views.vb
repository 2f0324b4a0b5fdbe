Imports MinoLix.Web.BusinessObjects

Namespace MinoLix.Web.Views

    ''' <summary>
    ''' What the membership presenter hands back to a page.
    ''' </summary>
    Public Interface IMembershipView
        ''' <summary>
        ''' Set by GetExistingUserInformation only when the login name has a row, and always after
        ''' IsExistingUser; with no row it is not set at all.
        ''' </summary>
        WriteOnly Property LoginUserInformation As UserInformation
        WriteOnly Property LoginResult As UserLogin
        WriteOnly Property IsExistingUser As Boolean
        WriteOnly Property LoginUserUID As Integer
        WriteOnly Property Promotions As List(Of Promotion)
        Property UserID As String
    End Interface

    ''' <summary>
    ''' What the step 2 presenter hands back to the page.
    ''' </summary>
    Public Interface IStep2View
        Inherits IMembershipView

        WriteOnly Property VehicleYears As List(Of GenericListItem)
        WriteOnly Property VehicleMakes As List(Of GenericListItem)
        WriteOnly Property VehicleModels As List(Of GenericListItem)
        ''' <summary>
        ''' The dealer lists narrow in this order: states by promotion, cities by state, names by
        ''' city and purchase date, and locations by name.
        ''' </summary>
        WriteOnly Property DealerStates As List(Of GenericListItem)
        WriteOnly Property DealerCities As List(Of GenericListItem)
        WriteOnly Property DealerNames As List(Of GenericListItem)
        WriteOnly Property DealerLocations As List(Of Dealer)
        WriteOnly Property TireModels As List(Of GenericListItem)
        WriteOnly Property TireSizes As List(Of GenericListItem)
        WriteOnly Property SaveCartID As Integer
        ''' <summary>
        ''' Set on each LoadSavedData call, after the lists it needs are refilled; with no saved row
        ''' it is a new Step2Values, its strings Nothing and its numbers 0.
        ''' </summary>
        WriteOnly Property SavedData As Step2Values
        WriteOnly Property SoccerLeagues As List(Of GenericListItem)
        WriteOnly Property DealerBrands As List(Of GenericListItem)
    End Interface

End Namespace
