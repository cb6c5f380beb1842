' Picks the tree node style from a folder's file list. It returns the application resource
' "TreeViewNodeStyleFull" when the list holds at least one file, otherwise
' "TreeViewNodeStyleEmpty".
Imports System.Windows.Data
Imports System.Globalization

Namespace MyConverters
''' <summary>
''' Converter zum dynamischen Anpassen des Styles der Treeview nodes (ordner mit dateien bzw. leere ordner)
''' </summary>
Public Class TreeViewNodeStyleConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Nothing counts as empty. Any value that is not an ObservableCollection of ServerFile
        ' throws InvalidCastException at the DirectCast.
        If value IsNot Nothing AndAlso DirectCast(value, System.Collections.ObjectModel.ObservableCollection(Of SLFileManager.FileManagerServiceReference.ServerFile)).Count > 0 Then
            Return System.Windows.Application.Current.Resources("TreeViewNodeStyleFull")
        Else
            Return System.Windows.Application.Current.Resources("TreeViewNodeStyleEmpty")
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Only one-way bindings can use this converter, because writing back throws.
        Throw New NotImplementedException
    End Function

End Class
End Namespace
