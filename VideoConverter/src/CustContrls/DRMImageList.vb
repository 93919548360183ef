' A control whose only added member is a public, initially empty list of images.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing

Namespace VideoConverter.CustContrls
Class DRMImageList
    Inherits Control

    Public ImageList As New List(Of Image)
End Class
End Namespace
