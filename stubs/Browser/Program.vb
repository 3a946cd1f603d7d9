' Stands in for the web page that hosts the Silverlight plug-in: starts the application, prints what the
' screen shows, and clicks the button that each line of standard input names.
Imports System.Windows.Controls

Module Program
    Private ReadOnly buttons As New Dictionary(Of String, Button)

    Sub Main()
        ' The folder it runs from, where Photo.xml and Image/ were copied, is the package root.
        ChDir(AppContext.BaseDirectory)
        Dim app As New SL4_ImageTransitionShow.App()
        app.Start()
        Show(app.RootVisual)
        Dim line = Console.ReadLine()
        Do While line IsNot Nothing
            If buttons.ContainsKey(line) Then
                buttons(line).OnClick()
                Show(app.RootVisual)
            Else
                Console.WriteLine("There is no button " & line)
            End If
            line = Console.ReadLine()
        Loop
    End Sub

    Private Sub Show(element As Object)
        If TypeOf element Is Button Then
            buttons(element.Name) = element
            Console.WriteLine(element.Name & ": " & element.Content)
        ElseIf TypeOf element Is Image Then
            Console.WriteLine(element.Name & ": " & element.Source?.UriSource.OriginalString)
        ElseIf TypeOf element Is Panel Then
            For Each child In element.Children
                Show(child)
            Next
        ElseIf TypeOf element Is UserControl Then
            Show(element.Content)
        End If
    End Sub
End Module
