' Starts the Silverlight app by showing MainPage; when no debugger is attached, unhandled
' exceptions are marked handled and their message and stack trace are raised as a JavaScript error
' in the hosting page.
Imports System.Windows
Imports System.Windows.Browser

Partial Public Class App
    Inherits Application

    Public Sub New()

        InitializeComponent()

    End Sub

    Private Sub Application_Startup(ByVal o As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        ' Load main page
        Me.RootVisual = New MainPage()
    End Sub

    Private Sub Application_Exit(ByVal o As Object, ByVal e As EventArgs) Handles Me.Exit

    End Sub

    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        If Not System.Diagnostics.Debugger.IsAttached Then

            e.Handled = True
            ' Runs later through the dispatcher rather than inside this handler.
            Deployment.Current.Dispatcher.BeginInvoke(New Action(Of ApplicationUnhandledExceptionEventArgs)(AddressOf ReportErrorToDOM), e)
        End If

    End Sub

    Private Sub ReportErrorToDOM(ByVal e As ApplicationUnhandledExceptionEventArgs)
        Try
            Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace
            ' Swapping double quotes and turning CRLF into a literal \n keeps the text valid
            ' inside the double-quoted script string.
            errorMsg = errorMsg.Replace(""""c, "'"c).Replace(vbCr + vbLf, "\n")

            ' Any failure here is swallowed by the empty Catch.
            HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight Application " + errorMsg + """);")
        Catch
        End Try
    End Sub

End Class
