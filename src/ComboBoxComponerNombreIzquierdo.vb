''' <summary>
''' A concrete ComboBoxComponerNombreBase keyed in the INI by its own class name, so every instance
''' shares one section, distinct from the other two variants. The Initialized handler restores the
''' stored state once WPF has initialised the control, after the base constructor has added the
''' items. Memento captures and applies the live state, and CaretakerMemento goes through a new
''' caretaker each time.
''' </summary>
Public Class ComboBoxComponerNombreIzquierdo
    Inherits ComboBoxComponerNombreBase
    Public Sub New()
        MyBase.New
    End Sub
    Private Sub Combo_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        CaretakerRestaurarMemento()
    End Sub
    Public Overrides Property Memento As ComboBoxMemento
        Get

            Dim comboBoxCNVO As New ComboBoxMemento

            comboBoxCNVO.ClaveMemento = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name         'Usar siempre el nombre de la clase para que no sea más de una
            comboBoxCNVO.IsEditable = MyBase.IsEditable
            comboBoxCNVO.IsReadOnly = MyBase.IsReadOnly
            comboBoxCNVO.SelectedIndex = SelectedIndex
            comboBoxCNVO.TextoSelectedItem = ZTextoSelectedItem

            Return comboBoxCNVO

        End Get
        Set(value As ComboBoxMemento)
            ' A null memento changes nothing. Because SelectedIndex is set before the text, the
            ' base selection handler runs first and can save, or can turn a stored 0 into -1.
            If value Is Nothing Then Exit Property

            MyBase.IsEditable = value.IsEditable
            MyBase.IsReadOnly = value.IsReadOnly
            SelectedIndex = value.SelectedIndex
            ZTextoSelectedItem = value.TextoSelectedItem

        End Set
    End Property
    Public Overrides Property CaretakerMemento As ComboBoxMemento
        Get
            Dim comboBoxComponerNombreCaretaker As New ComboBoxComponerNombreCaretaker

            'Usar siempre el nombre de la clase para que no sea más de una memoria
            Dim strClaveMemento As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Return comboBoxComponerNombreCaretaker.LeerDatosDeIni(strClaveMemento)
        End Get
        Set(value As ComboBoxMemento)

            Dim comboBoxComponerNombreCaretaker As New ComboBoxComponerNombreCaretaker
            comboBoxComponerNombreCaretaker.GuardarDatosEnIni(value)

        End Set
    End Property
End Class
