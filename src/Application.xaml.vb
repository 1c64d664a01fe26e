''' <summary>
''' Code-behind partial class for the WPF application object; no members declared here.
''' </summary>
Class Application

End Class
