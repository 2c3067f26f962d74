''' <summary>
''' A concrete ComboBoxComponerNombreBase persisted under its own class name, so all of its
''' instances share one INI section, separate from the other two variants. Its Initialized handler
''' restores the stored state after the base constructor has loaded the items. Memento maps the
''' control to and from a ComboBoxMemento. CaretakerMemento creates a new caretaker on every get or
''' set and reads or writes the INI directly.
''' </summary>
Public Class ComboBoxComponerNombreDerecho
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
            ' A null memento is ignored. Setting SelectedIndex before the text runs the base
            ' selection handler, which can save the state and turn a stored 0 into -1.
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
