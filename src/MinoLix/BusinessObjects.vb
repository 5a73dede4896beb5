Namespace MinoLix.Web.BusinessObjects

    Public Class UserInformation
        ''' <summary>
        ''' Kept as text, as read from the User row's UserID attribute.
        ''' </summary>
        Public Property UserID() As String
    End Class

    Public Class UserLogin
        ''' <summary>
        ''' Has one member, ProgramLogin, whose value is zero, the default for a new UserLogin.
        ''' </summary>
        Public Enum Status
            ProgramLogin
        End Enum

        Public Property LoginName() As String
        Public Property LoginStatus() As Status
    End Class

    Public Class WebsiteInformation
        Public Property TermsAndConditions() As String
    End Class

    ''' <summary>
    ''' LoadSavedData fills only CartID and SubmitMethodID; SaveSubmission reads CartID, UserID and
    ''' CreateUser.
    ''' </summary>
    Public Class Step3Values
        Public Property CartID() As Integer
        Public Property SubmitMethodID() As Integer
        Public Property UserID() As String
        Public Property SubmissionID() As Integer
        Public Property CreateUser() As String
    End Class

    Public Class SubmissionInformation
        Public Property SubmissionID() As Integer
    End Class

    Public Class SoccerLeague
    End Class

    Public Enum SubmissionMethod
        ''' <summary>
        ''' SaveSubmission stores this number, 1, as the row's SubmitMethodID.
        ''' </summary>
        ByCoupon = 1
    End Enum

End Namespace
