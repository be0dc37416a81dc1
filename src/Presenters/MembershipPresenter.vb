Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters

    Public Class MembershipPresenter
        Private ReadOnly _view As IMembershipView

        Public Sub New(view As IMembershipView)
            _view = view
        End Sub

        ''' <summary>Finds the user by login name and status; the view gets Nothing when there is none.</summary>
        Public Sub GetExistingUserInformation(login As UserLogin)
            ' user_id is cast to text so it fits UserInformation.UserID, and status is compared
            ' with the enum's number.
            Dim rows = Query("select user_id::text from users where login_name = @p0 and status = @p1",
                             login.LoginName, CInt(login.LoginStatus)).Rows
            ' When several rows match, only the first is used.
            Dim found = rows.Count > 0
            _view.IsExistingUser = found
            _view.LoginResult = If(found, login, Nothing)
            ' If evaluates only the chosen branch, so rows(0) is read only when a row exists.
            _view.LoginUserInformation = If(found, New UserInformation With {.UserID = rows(0)(0).ToString()}, Nothing)
        End Sub

    End Class

End Namespace
