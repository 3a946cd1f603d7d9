' Sets a new MainPage as the root visual at startup. Without a debugger attached, unhandled
' exceptions are marked handled and ReportErrorToDOM is queued on the dispatcher, so the error
' reaches the hosting page's script instead of ending the application.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class App
    Inherits Application

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Application_Startup(ByVal o As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        ' Toplevel Control laden
        RootVisual = New MainPage()
    End Sub

    Private Sub Application_Exit(ByVal o As Object, ByVal e As EventArgs) Handles Me.Exit

    End Sub

    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        ' Bei nicht behandelten Ausnahmen im Debugger eine Ausnahme auslösen.
        If Not System.Diagnostics.Debugger.IsAttached Then

            ' Die Ausnahme ist nicht behandelt und wird nun mit den Browser geteilt.

            e.Handled = True
            Deployment.Current.Dispatcher.BeginInvoke(New Action(Of ApplicationUnhandledExceptionEventArgs)(AddressOf ReportErrorToDOM), e)
        End If
    End Sub

    Private Sub ReportErrorToDOM(ByVal e As ApplicationUnhandledExceptionEventArgs)
        Try
            Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace
            ' Double quotes become single quotes and CRLF becomes a literal \n, so the message
            ' fits inside the double-quoted JavaScript string built below.
            errorMsg = errorMsg.Replace(""""c, "'"c).Replace(vbCrLf, "\n")

            ' Any error raised while evaluating is swallowed by the empty Catch.
            System.Windows.Browser.HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight Application " + errorMsg + """);")
        Catch
        End Try
    End Sub
End Class
