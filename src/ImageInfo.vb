''' <summary>
''' Item bound into the main window's list box, holding one image path string.
''' </summary>
Public Class ImageInfo

    Private _画像名 As String
    Public Property 画像名() As String
        Get
            Return _画像名
        End Get
        Set(ByVal value As String)
            _画像名 = value
        End Set
    End Property

End Class
