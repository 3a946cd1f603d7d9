' Stand-in for Silverlight 4's run-time and browser plug-in: only the members that src/ and its XAML use.
Imports System.Windows.Controls

Namespace System.Windows

''' <summary>
''' Imitates just enough of Silverlight to run the application outside a browser. Start raises
''' Startup, then Loaded down RootVisual's tree, and each handler goes through Run so that a thrown
''' exception reaches UnhandledException. LoadComponent builds elements from embedded XAML and
''' records their Name entries, which FindName then looks up.
''' </summary>
Public Class Application
    Public Shared Current As Application
    Public RootVisual As UIElement
    Public Event Startup As EventHandler(Of StartupEventArgs)
    Public Event [Exit] As EventHandler
    Public Event UnhandledException As EventHandler(Of ApplicationUnhandledExceptionEventArgs)

    Public Sub New()
        Current = Me
    End Sub

    ' The plug-in's part: Startup, then Loaded on each element of RootVisual's tree.
    Public Sub Start()
        Run(Sub() RaiseEvent Startup(Me, New StartupEventArgs()))
        Load(RootVisual)
    End Sub

    Private Sub Load(element As FrameworkElement)
        Run(Sub() element.RaiseLoaded())
        If TypeOf element Is Panel Then
            For Each child In DirectCast(element, Panel).Children
                Load(child)
            Next
        ElseIf TypeOf element Is UserControl Then
            Load(DirectCast(element, UserControl).Content)
        End If
    End Sub

    ' The plug-in stops on an exception that no UnhandledException handler marks handled.
    Friend Sub Run(handler As Action)
        Try
            handler()
        Catch ex As Exception
            Dim e As New ApplicationUnhandledExceptionEventArgs With {.ExceptionObject = ex}
            RaiseEvent UnhandledException(Me, e)
            If Not e.Handled Then Throw
        End Try
    End Sub

    Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
        Dim reader As New XamlReader With {.Assembly = component.GetType().Assembly}
        ' Only the file name of the locator is used, as the name of a manifest resource in the
        ' component's assembly.
        reader.Fill(component, XElement.Load(reader.Assembly.GetManifestResourceStream(IO.Path.GetFileName(resourceLocator.OriginalString))))
        If TypeOf component Is FrameworkElement Then DirectCast(component, FrameworkElement).Names = reader.Names
    End Sub
End Class

' A plain XAML reader: what the stand-in has no property for (layout, which it does not draw) is skipped.
Friend Class XamlReader
    Public Assembly As Reflection.Assembly
    Public Names As New Dictionary(Of String, Object)

    Sub Fill(element As Object, node As XElement)
        For Each attribute In node.Attributes()
            If attribute.Name.LocalName = "Name" Then Names(attribute.Value) = element
            Dim p = element.GetType().GetProperty(attribute.Name.LocalName)
            If p?.CanWrite Then p.SetValue(element, attribute.Value)
        Next
        For Each child In node.Elements()
            If child.Name.LocalName = "VisualStateManager.VisualStateGroups" Then
                For Each group In child.Elements()
                    DirectCast(element, FrameworkElement).Groups.Add(Make(group))
                Next
            ElseIf child.Name.LocalName.Contains(".") Then
            ElseIf TypeOf element Is Panel Then
                element.Children.Add(Make(child))
            ElseIf TypeOf element Is VisualStateGroup Then
                element.States.Add(Make(child))
            Else
                element.Content = Make(child)
            End If
        Next
    End Sub

    Function Make(node As XElement) As Object
        Dim ns = node.Name.NamespaceName, name = node.Name.LocalName
        Dim element = Activator.CreateInstance(If(ns.StartsWith("clr-namespace:"), Assembly.GetType(ns.Substring(14) & "." & name),
                                                  GetType(XamlReader).Assembly.GetTypes().First(Function(t) t.Name = name)))
        Fill(element, node)
        Return element
    End Function
End Class

Public Class StartupEventArgs
End Class

Public Class ApplicationUnhandledExceptionEventArgs
    Public ExceptionObject As Exception
    Public Handled As Boolean
End Class

Public Class Deployment
    Public Shared Current As New Deployment
    Public Dispatcher As New Threading.Dispatcher
End Class

Public Class RoutedEventArgs
End Class

Public Delegate Sub RoutedEventHandler(sender As Object, e As RoutedEventArgs)

Public Class UIElement
    Public Opacity As Double = 1
End Class

Public Class FrameworkElement
    Inherits UIElement
    Friend Names As New Dictionary(Of String, Object)
    Friend Groups As New List(Of VisualStateGroup)
    Public Property Name As String
    Public Event Loaded As RoutedEventHandler

    Public Function FindName(name As String) As Object
        Return Names.GetValueOrDefault(name)
    End Function

    Friend Sub RaiseLoaded()
        RaiseEvent Loaded(Me, New RoutedEventArgs())
    End Sub
End Class

Public Class VisualStateManager
    ' The groups stand on the content root, as in Silverlight.
    Public Shared Function GoToState(control As Control, stateName As String, useTransitions As Boolean) As Boolean
        ' Unlike Silverlight, which can play the state's storyboard, this only records the state
        ' as its group's CurrentState and ignores useTransitions. A control that is not a
        ' UserControl fails the cast.
        For Each group In DirectCast(DirectCast(control, UserControl).Content, FrameworkElement).Groups
            For Each state In group.States
                If state.Name = stateName Then group.CurrentState = state : Return True
            Next
        Next
        Return False
    End Function
End Class

Public Class VisualStateGroup
    Public Property Name As String
    Public States As New List(Of VisualState)
    Public CurrentState As VisualState
End Class

Public Class VisualState
    Public Property Name As String
End Class

End Namespace

Namespace System.Windows.Controls

Public Class Control
    Inherits FrameworkElement
End Class

Public Class UserControl
    Inherits Control
    Public Property Content As UIElement
End Class

Public Class Panel
    Inherits FrameworkElement
    Public Children As New List(Of UIElement)
End Class

Public Class Grid
    Inherits Panel
End Class

Public Class StackPanel
    Inherits Panel
End Class

Public Class Button
    Inherits Control
    Public Property Content As Object
    Public Event Click As RoutedEventHandler

    ' Protected in Silverlight: public here, so that the page can press the button.
    Public Sub OnClick()
        Application.Current.Run(Sub() RaiseEvent Click(Me, New RoutedEventArgs()))
    End Sub
End Class

Public Class Image
    Inherits FrameworkElement
    Public Source As Media.ImageSource
End Class

End Namespace

Namespace System.Windows.Media
Public Class ImageSource
End Class
End Namespace

Namespace System.Windows.Media.Imaging
Public Class BitmapImage
    Inherits ImageSource
    Public UriSource As Uri

    Public Sub New(uriSource As Uri)
        Me.UriSource = uriSource
    End Sub
End Class
End Namespace

Namespace System.Windows.Media.Animation
Public Class Storyboard
End Class
End Namespace

Namespace System.Windows.Threading
Public Class Dispatcher
    ' Runs the call at once: there is no message loop.
    Public Sub BeginInvoke(d As [Delegate], ParamArray args As Object())
        d.DynamicInvoke(args)
    End Sub
End Class
End Namespace

Namespace System.Windows.Browser
Public Class HtmlPage
    Public Shared Window As New HtmlWindow
End Class

' The browser's script engine: Eval writes the script to standard output.
Public Class HtmlWindow
    Public Sub Eval(code As String)
        Console.WriteLine(code)
    End Sub
End Class
End Namespace
