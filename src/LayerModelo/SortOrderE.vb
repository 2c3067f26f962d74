' Names the sort direction choices: none, ascending or descending.
Namespace LayerModelo

    Public Enum SortOrderE
        ''' <summary>
        ''' Zero makes None the value of any unset SortOrderE field.
        ''' </summary>
        None = 0
        Ascendente = 1
        Descendente = 2
    End Enum
End Namespace
