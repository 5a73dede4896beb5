' Shows the terms and conditions to a signed-in user, with the page acting as the view for a
' membership presenter and a step-3 presenter. Init creates both presenters and passes them the
' page. On each request Load sends unauthenticated users to the login page and copies the cart and
' promotion IDs from the profile. Only on the first request does it call LoadPageData, which asks
' the presenters for user details, terms text and saved cart data. The presenters hand their
' results back through the write-only view properties, which store them in fields, in ViewState or
' in the terms label.
Imports System.Web
Imports System.Security.Principal
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration

Imports AppGlobal
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Presenters
Imports MinoLix.Web.UI
Imports MinoLix.Web.Views

Partial Class Obsalia_User_TermsPrint
    Inherits BasePage
    Implements System.Web.SessionState.IRequiresSessionState, IMembershipView, IStep3View

    Dim _saveCartID As Int32 = -1  'ID of saving submission
    Private _submissionID As Int32 = -1  'ID of submitting step4

    Private _uploadRootDirectory As String = "~/Upload/Obsalia/"

    Private membershipPresenter As MembershipPresenter
    Private step3Presenter As Step3Presenter

#Region "Private Properties"
    Private _isExistingUser As Boolean

#End Region

    Public WriteOnly Property LoginUserInformation() As UserInformation Implements IMembershipView.LoginUserInformation
        Set(ByVal value As UserInformation)
            ' A Nothing value is ignored, so any UserID already held stays in place.
            If Not value Is Nothing Then
                Me.UserID = value.UserID
            End If
        End Set
    End Property

    Public WriteOnly Property LoginResult() As MinoLix.Web.BusinessObjects.UserLogin Implements MinoLix.Web.Views.IMembershipView.LoginResult
        Set(ByVal value As MinoLix.Web.BusinessObjects.UserLogin)
        End Set
    End Property

    Public WriteOnly Property IsExistingUser() As Boolean Implements IStep3View.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set

    End Property

    Public WriteOnly Property GetTermsAndConditions() As WebsiteInformation Implements IStep3View.GetTermsAndConditions
        Set(ByVal value As WebsiteInformation)
            ' The terms text goes straight into the label, so value must not be Nothing; on
            ' postbacks the label keeps the text through its own view state.
            lblInternetText.Text = value.TermsAndConditions
        End Set
    End Property

    Public WriteOnly Property LoginUserUID() As Integer Implements MinoLix.Web.Views.IMembershipView.LoginUserUID
        Set(ByVal value As Integer)
            Me.UniqueIdentifierID = value
        End Set
    End Property

    Public WriteOnly Property SaveCartID() As Integer Implements MinoLix.Web.Views.IStep3View.SaveCartID
        Set(ByVal value As Integer)
            _saveCartID = value
        End Set
    End Property

    Public WriteOnly Property SavedData() As Step3Values Implements MinoLix.Web.Views.IStep3View.SavedData
        Set(ByVal value As Step3Values)
            ' Saved selections are shown only when both IDs are positive; for example, CartID 5
            ' with SubmitMethodID 0 shows nothing.
            If value.CartID > 0 AndAlso value.SubmitMethodID > 0 Then

                DisplaySavedSelections(value)

            End If
        End Set
    End Property

    Public WriteOnly Property SubmissionResult() As SubmissionInformation Implements MinoLix.Web.Views.IStep3View.SubmissionResult
        Set(ByVal value As SubmissionInformation)
            ' The presenter reports the saved submission here after SaveSubmission in
            ' SubmitReward.
            _submissionID = value.SubmissionID
        End Set

    End Property

    Public Property SoccerLeagueDetails() As SoccerLeague Implements MinoLix.Web.Views.IStep3View.SoccerLeagueDetails

    Public Property UserID() As String
        Get
            ' An empty field means unset, so after a postback the value is read back from
            ' ViewState, where the setter stored it.
            If _userID = "" Then
                _userID = CStr(ViewState("UserID"))
            End If

            Return _userID
        End Get
        Set(ByVal Value As String)
            _userID = Value
            Me.ViewState("UserID") = Value

        End Set
    End Property

    Public Property CartID() As Integer
        Get
            ' Zero counts as unset, so a stored 0 is read from ViewState on every get; CInt of a
            ' missing entry also gives 0.
            If _cartID = 0 Then
                _cartID = CInt(ViewState("CartID"))
            End If

            Return _cartID
        End Get
        Set(ByVal Value As Integer)
            _cartID = Value
            Me.ViewState("CartID") = Value

        End Set
    End Property

    Public Property UniqueIdentifierID() As Integer

        Get
            If _uniqueIdentifierID = 0 Then
                _uniqueIdentifierID = CInt(ViewState("UniqueIdentifierID"))
            End If

            Return _uniqueIdentifierID
        End Get
        Set(ByVal Value As Integer)
            _uniqueIdentifierID = Value
            Me.ViewState("UniqueIdentifierID") = Value

        End Set
    End Property

    Public Property PromotionID() As Integer

        Get
            If _promotionID = 0 Then
                _promotionID = CInt(ViewState("PromotionID"))
            End If

            Return _promotionID
        End Get
        Set(ByVal Value As Integer)
            _promotionID = Value
            Me.ViewState("PromotionID") = Value

        End Set
    End Property

    Private _userID As String
    Private _cartID, _uniqueIdentifierID, _promotionID As Integer

#Region " Web Form Designer Generated Code "


#End Region

#Region "Page Events"

    Protected Sub Obsalia_User_TermsPrint_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' The page name is set before sending so that the error email identifies this page.
        Diagnostics.CurrentContext.PageName = "TermsPrint.aspx"
        Diagnostics.CurrentContext.SendErrorEmail(Server.GetLastError())

    End Sub

    Protected Sub Obsalia_User_TermsPrint_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        membershipPresenter = New MinoLix.Web.Presenters.MembershipPresenter(Me)
        step3Presenter = New MinoLix.Web.Presenters.Step3Presenter(Me)
    End Sub


    Protected Sub Obsalia_User_TermsPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("WebSiteName")) + "Terms and Conditions"
        If Request.IsAuthenticated = False Then
            ' Passing False and then calling CompleteRequest ends the request without aborting the
            ' thread; the Else branch keeps the rest of Load from running.
            HttpContext.Current.Response.Redirect("~/Obsalia/Login.aspx", False)
            HttpContext.Current.ApplicationInstance.CompleteRequest()
        Else

            ' Runs on postbacks too, and any non-positive profile value becomes 0; for example,
            ' Profile.CartID of -3 stores CartID 0.
            If Not Profile.CartID <= 0 Then
                CartID = Profile.CartID
            Else
                CartID = 0
            End If

            If Not Profile.PromotionID <= 0 Then
                PromotionID = Profile.PromotionID
            Else
                PromotionID = 0
            End If

            ' The presenter calls happen only on the first request, because the results they
            ' produce survive postbacks in ViewState.
            If Page.IsPostBack = False Then

                LoadPageData()
            End If
        End If
    End Sub

    Protected Function ValidatePageData() As Boolean
        Return True
    End Function

    Protected Sub LoadPageData()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadPageData", String.Empty)

        Dim loginUser As New MinoLix.Web.BusinessObjects.UserLogin

        loginUser.LoginName = User.Identity.Name
        ' The presenter uses this login to find the user, then sets LoginUserInformation and
        ' LoginUserUID on the page.
        loginUser.LoginStatus = MinoLix.Web.BusinessObjects.UserLogin.Status.ProgramLogin

        membershipPresenter.GetExistingUserInformation(loginUser)
        ' Depends on Load having set PromotionID and CartID first, which is why Load assigns them
        ' before calling this method.
        step3Presenter.GetTermsAndConditions(PromotionID)
        step3Presenter.LoadSavedData(CartID)

        LoadFilesForRebate()
    End Sub

    Protected Sub SavePageData()

        'None
    End Sub

    Protected Sub SubmitReward()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "SubmitReward", String.Empty)

        Dim sv As New Step3Values

        sv.CartID = CartID
        sv.UserID = UserID
        ' -1 matches the field's starting value before any SubmissionResult arrives.
        sv.SubmissionID = -1
        sv.CreateUser = User.Identity.Name

        ' The outcome comes back through the SubmissionResult setter rather than as a return
        ' value.
        step3Presenter.SaveSubmission(sv, SubmissionMethod.ByCoupon, False, 1, 0, String.Empty)

    End Sub

    Protected Sub DisplaySavedSelections(ByVal selections As Step3Values)

    End Sub


    Protected Sub FileUpload(ByVal docNumber As Integer, ByVal fileUploadControl As System.Web.UI.WebControls.FileUpload, ByVal lnkUpload As HyperLink, ByVal btnDelete As ImageButton, ByVal statusLabel As Label)

    End Sub

    Private Sub LoadFilesForRebate()


    End Sub

#End Region

    Protected Sub DeleteUploadedFile(ByVal fullFileName As String)

        ' The file is deleted only if it exists, and the file list is reloaded either way.
        Dim fi As New System.IO.FileInfo(fullFileName)

        If fi.Exists Then
            fi.Delete()
        End If

        LoadFilesForRebate()

    End Sub

End Class
