Namespace MinoLix.Web.UI

    ''' <summary>
    ''' The base of the site's pages: it gives them the signed-in user's profile.
    ''' </summary>
    Public Class BasePage
        Inherits System.Web.UI.Page

        Private _profile As ProfileCommon

        Protected ReadOnly Property Profile() As ProfileCommon
            Get
                If _profile Is Nothing Then
                    _profile = New ProfileCommon(User.Identity.Name)
                End If

                Return _profile
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The profile values of one user, kept in the database by login name. A user without a row
    ''' has no cart and no promotion.
    ''' </summary>
    Public Class ProfileCommon

        Private ReadOnly _loginName As String

        Public Property CartID As Integer
        Public Property PromotionID As Integer
        Public Property SubmissionID As Integer

        Public Sub New(ByVal loginName As String)
            _loginName = loginName

            Dim rows As DataTable = Database.Run("GetProfile", "@p_LoginName", loginName)
            If rows.Rows.Count > 0 Then
                CartID = CInt(rows.Rows(0)("CartID"))
                PromotionID = CInt(rows.Rows(0)("PromotionID"))
                SubmissionID = CInt(rows.Rows(0)("SubmissionID"))
            End If
        End Sub

        Public Sub Save()
            Database.Run("SaveProfile", "@p_LoginName", _loginName, "@p_CartID", CartID, "@p_PromotionID", PromotionID, "@p_SubmissionID", SubmissionID)
        End Sub

    End Class

End Namespace
