''' <summary>
''' A plain data holder for a combo's persisted state: the INI section key, two edit flags, the
''' selected index and the visible text. A new instance has an empty key, both flags False, index 0
''' and empty text, and CreateNew simply returns such an instance.
''' </summary>
Public Class ComboBoxMemento
    Implements IComboBoxMemento

    Public Property ClaveMemento As String Implements IComboBoxMemento.ClaveMemento
    Public Property IsEditable As Boolean Implements IComboBoxMemento.IsEditable
    Public Property IsReadOnly As Boolean Implements IComboBoxMemento.IsReadOnly
    Public Property SelectedIndex As Integer Implements IComboBoxMemento.SelectedIndex
    Public Property TextoSelectedItem As String Implements IComboBoxMemento.TextoSelectedItem

    Public Sub New()
        ClaveMemento = String.Empty
        IsEditable = False
        IsReadOnly = False
        SelectedIndex = 0
        TextoSelectedItem = String.Empty
    End Sub

    Public Shared Function CreateNew() As ComboBoxMemento
        Return New ComboBoxMemento()
    End Function
End Class
