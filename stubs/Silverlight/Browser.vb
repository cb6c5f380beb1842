Namespace System.Windows.Browser
    ''' <summary>
    ''' The HTML bridge: the hosting page's address and query string, and the window, which prints
    ''' what the page hands to the browser.
    ''' </summary>
    Public NotInheritable Class HtmlPage
        Public Shared ReadOnly Property Document As HtmlDocument
        Public Shared ReadOnly Property Window As New HtmlWindow()

        ''' <summary>
        ''' The browser opens the page at address.
        ''' </summary>
        Public Shared Sub Open(ByVal address As Uri)
            _Document = New HtmlDocument(address)
        End Sub
    End Class

    Public Class HtmlDocument
        Public ReadOnly Property DocumentUri As Uri
        Public ReadOnly Property QueryString As New Dictionary(Of String, String)

        Friend Sub New(ByVal address As Uri)
            DocumentUri = address
            For Each pair As String In address.Query.TrimStart("?"c).Split({"&"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts As String() = pair.Split({"="c}, 2)
                QueryString(Uri.UnescapeDataString(parts(0))) = If(parts.Length > 1, Uri.UnescapeDataString(parts(1)), "")
            Next
        End Sub
    End Class

    Public Class HtmlWindow
        Public ReadOnly Property IsClosed As Boolean

        Public Function Eval(ByVal code As String) As Object
            ' Only prints the script and returns Nothing, unlike Silverlight, where Eval runs the
            ' script in the hosting page and returns its result; SetProperty and Invoke here
            ' likewise only print.
            Console.WriteLine("eval: " & code)
            Return Nothing
        End Function

        Public Sub SetProperty(ByVal name As String, ByVal value As Object)
            Console.WriteLine("set " & name & " = " & CStr(value))
        End Sub

        Public Function Invoke(ByVal name As String, ByVal ParamArray args() As Object) As Object
            Console.WriteLine("invoke " & name)
            If name = "close" Then _IsClosed = True
            Return Nothing
        End Function
    End Class
End Namespace
