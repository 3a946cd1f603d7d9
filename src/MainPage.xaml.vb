' Root page set by App at startup; its constructor only loads its XAML.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows.Browser
Imports System.Xml.XPath
Imports System.Xml.Schema
Partial Public Class MainPage
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
