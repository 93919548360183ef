' Event data that carries one ProfileInfo to handlers.
Namespace VideoConverter.ProFile.Controls
Public Class ProfileEventArgs : Inherits EventArgs
    Public Info As ProfileInfo
End Class
End Namespace
