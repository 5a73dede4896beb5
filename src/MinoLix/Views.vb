Namespace MinoLix.Web.Views

    ''' <summary>
    ''' Write-only members let a presenter push results without reading view state.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property LoginUserInformation() As UserInformation
        WriteOnly Property LoginResult() As UserLogin
        WriteOnly Property LoginUserUID() As Integer
    End Interface

    Public Interface IStep3View
        WriteOnly Property IsExistingUser() As Boolean
        WriteOnly Property GetTermsAndConditions() As WebsiteInformation
        WriteOnly Property SaveCartID() As Integer
        WriteOnly Property SavedData() As Step3Values
        WriteOnly Property SubmissionResult() As SubmissionInformation
        ''' <summary>
        ''' The only member that can also be read back; Step3Presenter neither reads nor sets it.
        ''' </summary>
        Property SoccerLeagueDetails() As SoccerLeague
    End Interface

End Namespace
