''' <summary>
''' "Example ADDRESS [NAME]": prints the service's whole tree, adds the folder NAME (NewFolder by
''' default) to the root folder and prints the service's reply.
''' </summary>
Module Example

    Sub Main(ByVal args() As String)
        Dim client As New FileManagerServiceClient(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(args(0)))
        Dim root As ServerFolder = client.GetFileTreeAll()(0)
        PrintFolder(root, "")
        Console.WriteLine(client.AddFolder(IO.Path.Combine(root.FullPath, root.FolderName), If(args.Length > 1, args(1), "NewFolder")))
        client.Close()
    End Sub

    Private Sub PrintFolder(ByVal folder As ServerFolder, ByVal indent As String)
        Console.WriteLine(indent & folder.FolderName & "/")
        For Each file As ServerFile In folder.Files
            Console.WriteLine(indent & "  " & file.FileName)
        Next
        For Each subFolder As ServerFolder In folder.SubFolders
            PrintFolder(subFolder, indent & "  ")
        Next
    End Sub

End Module
