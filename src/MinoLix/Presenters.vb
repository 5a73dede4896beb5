Namespace MinoLix.Web.Presenters

    ''' <summary>
    ''' Fills IMembershipView from the User row whose LoginName matches the login.
    ''' </summary>
    Public Class MembershipPresenter

        Private ReadOnly _view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            _view = view
        End Sub

        Public Sub GetExistingUserInformation(ByVal login As UserLogin)
            Dim user As XElement = DataFile.Find("User", "LoginName", login.LoginName)

            ' An unknown login name sets LoginUserInformation to Nothing and leaves LoginUserUID
            ' as the view had it.
            If user Is Nothing Then
                _view.LoginUserInformation = Nothing
            Else
                _view.LoginUserInformation = New UserInformation With {.UserID = user.@UserID}
                _view.LoginUserUID = CInt(user.@UniqueIdentifierID)
            End If
        End Sub

    End Class

    Public Class Step3Presenter

        Private ReadOnly _view As IStep3View

        Public Sub New(ByVal view As IStep3View)
            _view = view
        End Sub

        Public Sub GetTermsAndConditions(ByVal promotionID As Integer)
            ' Find compares the attribute text with CStr(promotionID), so 7 matches
            ' PromotionID="7" but not "07".
            Dim promotion As XElement = DataFile.Find("Promotion", "PromotionID", promotionID)

            If promotion Is Nothing Then
                _view.GetTermsAndConditions = Nothing
            Else
                ' If the row has no TermsAndConditions attribute, the view still gets an object,
                ' with TermsAndConditions left as Nothing.
                _view.GetTermsAndConditions = New WebsiteInformation With {.TermsAndConditions = promotion.@TermsAndConditions}
            End If
        End Sub

        ' A cart with no saved selections gives empty values.
        Public Sub LoadSavedData(ByVal cartID As Integer)
            Dim saved As New Step3Values
            Dim cart As XElement = DataFile.Find("Cart", "CartID", cartID)

            ' For an unknown cart the view gets CartID and SubmitMethodID at 0.
            If cart IsNot Nothing Then
                saved.CartID = cartID
                saved.SubmitMethodID = CInt(cart.@SubmitMethodID)
            End If

            _view.SavedData = saved
        End Sub

        Public Sub SaveSubmission(ByVal values As Step3Values, ByVal method As SubmissionMethod, ByVal isResubmission As Boolean, ByVal statusID As Integer, ByVal parentSubmissionID As Integer, ByVal comments As String)
            ' No SubmissionID is set here; DataFile.Add assigns one, one above the highest
            ' existing Submission ID, while holding its write lock.
            Dim row As XElement = <Submission CartID=<%= values.CartID %> UserID=<%= values.UserID %> CreateUser=<%= values.CreateUser %>
                                      SubmitMethodID=<%= CInt(method) %> IsResubmission=<%= isResubmission %> StatusID=<%= statusID %>
                                      ParentSubmissionID=<%= parentSubmissionID %> Comments=<%= comments %>/>

            ' The view receives the new ID, so the first Submission row in the file gets 1.
            _view.SubmissionResult = New SubmissionInformation With {.SubmissionID = DataFile.Add(row, "SubmissionID")}
        End Sub

    End Class

End Namespace
