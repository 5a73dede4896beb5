Namespace AppGlobal

    ' The signed-in user's profile, read from that user's record in the data file.
    Public Class ProfileCommon
        Inherits System.Web.Profile.ProfileBase

        Public ReadOnly Property CartID() As Integer
            Get
                Return UserValue("CartID")
            End Get
        End Property

        Public ReadOnly Property PromotionID() As Integer
            Get
                Return UserValue("PromotionID")
            End Get
        End Property

        Private _user As XElement

        ' The user's record is read once for each profile, that is once a request.
        Private Function UserValue(ByVal name As String) As Integer
            If _user Is Nothing Then
                _user = DataFile.Find("User", "LoginName", UserName)
            End If

            If _user Is Nothing Then
                Return 0
            End If

            Return CInt(_user.Attribute(name))
        End Function

    End Class

End Namespace
