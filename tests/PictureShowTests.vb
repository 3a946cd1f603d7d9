Imports System.IO
Imports Xunit

' Each test starts the real App as the plug-in does; they share the current directory and the console.
Public Class PictureShowTests
    ''' <summary>
    ''' Runs the real App from a chosen folder with console output captured, then drives it by
    ''' pressing the stub buttons. Each case compares a one-line summary of the screen with what it
    ''' expects. Start must come first in each test, because it sets the current directory and
    ''' redirects the console that Screen reads back.
    ''' </summary>
    Private ReadOnly output As New StringWriter()

    Private Function Start(folder As String) As Object
        Directory.SetCurrentDirectory(folder)
        Console.SetOut(output)
        Dim app As New SL4_ImageTransitionShow.App()
        app.Start()
        ' The show is taken as the first child of the root's LayoutRoot panel. Late binding
        ' resolves FindName and Children at run time.
        Return CObj(app.RootVisual).FindName("LayoutRoot").Children(0)
    End Function

    ' The picture shown, the two buttons' text, then any error reported to the page.
    Private Function Screen(show As Object) As String
        Return show.FindName("ImageShowArea").FindName("Image1").Source.UriSource.OriginalString & " " &
            show.FindName("Button1").Content & " " & show.FindName("Button2").Content & output.ToString()
    End Function

    <Fact>
    Public Sub StartShowsTheFirstPicture()
        Assert.Equal("Image/1.png < >", Screen(Start(AppContext.BaseDirectory)))
    End Sub

    <Fact>
    Public Sub NextSwitchesStateAndStopsAtTheLast()
        Dim show = Start(AppContext.BaseDirectory)
        Dim group = show.FindName("ImageShowArea").FindName("VisualStateGroup")
        show.FindName("Button2").OnClick()
        Assert.Equal("ImageTransitionShow2", CStr(group.CurrentState.Name))
        Assert.Equal("Image/2.png < 2/3", Screen(show))
        show.FindName("Button2").OnClick()
        ' A second press moves back to the first state, so each move alternates between the two
        ' states.
        Assert.Equal("ImageTransitionShow", CStr(group.CurrentState.Name))
        show.FindName("Button2").OnClick()
        Assert.Equal("Image/3.png < 3/3", Screen(show))
    End Sub

    <Fact>
    Public Sub PreviousStopsAtTheFirst()
        Dim show = Start(AppContext.BaseDirectory)
        show.FindName("Button2").OnClick()
        show.FindName("Button1").OnClick()
        show.FindName("Button1").OnClick()
        Assert.Equal("Image/1.png 1/3 >", Screen(show))
    End Sub

    <Fact>
    Public Sub AnUnhandledErrorIsReportedToThePage()
        Dim folder = Directory.CreateTempSubdirectory().FullName
        File.WriteAllText(Path.Combine(folder, "Photo.xml"), "<Photo />")
        Start(folder)
        ' A Photo.xml with no entries makes start-up fail, and the error is expected to reach the
        ' page as a script that Eval writes to the captured output.
        Assert.StartsWith("throw new Error(""Unhandled Error in Silverlight Application ", output.ToString())
    End Sub

End Class
