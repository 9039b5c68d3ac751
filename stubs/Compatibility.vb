' Stand-in for Microsoft.VisualBasic.Compatibility (the VB6 compatibility library, not to be had
' here): only GetItemString, which LogoForm calls through its alias VB6.
Namespace Global.Microsoft.VisualBasic.Compatibility

    Public Module Support

        ''' <summary>
        ''' The text the combo box shows for the item at index.
        ''' </summary>
        Public Function GetItemString(ByVal list As ComboBox, ByVal index As Integer) As String
            Return list.GetItemText(list.Items(index))
        End Function

    End Module

End Namespace
