' Loads image names from Photo.xml into a list and lets two buttons page through them in the
' ImageShowArea control. Each step toggles between two visual states so the transition replays,
' then swaps Image1's source. The clicked button shows the position as "n/total", while the other
' button returns to its arrow.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Xml.Linq
Imports System.Windows.Media.Animation

Partial Public Class ButtonSilverlightControl
    Inherits UserControl

    'XMLファイル読み込み関連
    Dim myImageList As New List(Of String)
    ''' <summary>
    ''' Zero-based index into myImageList, kept within 0 to ImageCount-1 by the click handlers.
    ''' </summary>
    Dim no As Integer = 0    '画像を示す変数
    Dim query As IEnumerable(Of XElement)
    Dim ImageCount As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ButtonSilverlightControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        'xmlファイル読み込み
        Dim xDoc As XElement = XElement.Load("Photo.xml")
        query = From c In xDoc.Descendants("画像名") Select c

        'xmlの個数
        ImageCount = query.Count()

        'リストに要素を登録
        For Each c As XElement In query
            myImageList.Add(c.Value)
        Next c

        '最初に表示する画像を読み込みと、設定
        ImageShowArea.Image1.Opacity = 1
        ' With no 画像名 elements in the file, myImageList(0) throws.
        ImageShowArea.Image1.Source = New BitmapImage(New Uri("Image/" & myImageList(0), UriKind.Relative))

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button2.Click
        Button1.Content = "<"
        ' Clamped so repeated clicks stay on the last image: with 5 images and no = 4, Min(5, 4)
        ' keeps 4 and the button shows "5/5".
        no = Math.Min(no + 1, ImageCount - 1)
        Call TransitionImageShow()
        Button2.Content = no + 1 & "/" & ImageCount

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button1.Click
        Button2.Content = ">"
        no = Math.Max(no - 1, 0)
        Call TransitionImageShow()
        Button1.Content = no + 1 & "/" & ImageCount

    End Sub

    Private Sub TransitionImageShow()

        ' Alternates the target state because going to the current state again would not replay
        ' its animation. The Nothing check covers the first call.
        If ImageShowArea.VisualStateGroup.CurrentState IsNot Nothing AndAlso _
        ImageShowArea.VisualStateGroup.CurrentState.Name = "ImageTransitionShow2" Then
            VisualStateManager.GoToState(ImageShowArea, "ImageTransitionShow", True)
        Else
            VisualStateManager.GoToState(ImageShowArea, "ImageTransitionShow2", True)
        End If

        ImageShowArea.Image1.Source = New BitmapImage(New Uri("Image/" & myImageList(no), UriKind.Relative))

    End Sub

End Class
