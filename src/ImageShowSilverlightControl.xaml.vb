' Code-behind that only initializes the XAML-defined image display control.
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class ImageShowSilverlightControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
