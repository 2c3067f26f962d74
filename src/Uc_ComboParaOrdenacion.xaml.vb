' Code-behind for a control holding two combo boxes from its XAML, one filled with the names of
' LayerModelo.OrdenarFotosPorE and one with the names of LayerModelo.SortOrderE.
Option Strict On
Option Explicit On

Imports System.Windows

Partial Public Class Uc_ComboParaOrdenacion


    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, which creates the two named combo boxes this method
        ' fills.
        InicializarElComponente()

    End Sub

    ''' Rellena los combos de selección con los valores del objeto
    Private Sub InicializarElComponente()
        ' Clearing first makes the list exactly the enum names, whatever the combo already held.
        Me.ComboBoxOrdenarPor.Items.Clear()
        For Each item As String In [Enum].GetNames(GetType(LayerModelo.OrdenarFotosPorE))
            Me.ComboBoxOrdenarPor.Items.Add(item)
        Next
        ' Index 3 picks the fourth name in the order GetNames returns.
        Me.ComboBoxOrdenarPor.SelectedIndex = 3
        Me.ComboBoxOrdenarPor.IsEditable = False
        ComboBoxAscendenteDescendente.Items.Clear()

        For Each item As String In [Enum].GetNames(GetType(LayerModelo.SortOrderE))
            ComboBoxAscendenteDescendente.Items.Add(item)
        Next


        ComboBoxAscendenteDescendente.SelectedIndex = 0
        ComboBoxAscendenteDescendente.IsEditable = False
    End Sub


End Class
