' A drop-down whose items are the names of LayerModelo.SortOrderE, exposing the choice either as
' text or as the enum value, and raising the bubbling routed event ZValueChanged whenever the
' selection changes or the control loses focus. Its state (editable and read-only flags, selected
' index and text) is captured in a ComboBoxMemento keyed by the class name.
' CaretakerGuardarMemento and CaretakerRestaurarMemento move that memento to and from a
' ComboBoxComponerNombreCaretaker. Restoring applies the index before the text, so a stored text
' that names an item takes precedence over the stored index.
Imports System.Windows.Controls
Imports System.Windows

Public Class ComboBoxOrdenacionAscendente
    Inherits ComboBox

    ''' <summary>
    ''' Registered once for the type; handlers attached through ZValueChanged are stored on this
    ''' element against this routed event, and because the strategy is Bubble, ancestors in the tree
    ''' can listen for it too.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ComboBoxOrdenacionAscendente))

    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raises ZValueChanged through the element's own routing with this instance as source; both
    ''' the LostFocus and SelectionChanged handlers call it.
    ''' </summary>
    Protected Sub ZOnZValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    Public Sub New()

        CargaItems()

    End Sub

    Private Sub CargaItems()
        Me.IsEditable = False
        Me.IsReadOnly = False
        Me.HorizontalAlignment = HorizontalAlignment.Stretch
        Me.VerticalAlignment = VerticalAlignment.Stretch
        Me.Items.Clear()
        ' Items are the plain enum names as strings, so Enum.Parse in ZValorEnumeracion can turn
        ' any of them back into a value, and index 0 is the first name GetNames returns.
        Dim enumerationType = GetType(LayerModelo.SortOrderE)
        For Each item As String In [Enum].GetNames(enumerationType)

            Me.Items.Add(item)
        Next
        Me.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' After ZValueChanged is raised, LostFocus is marked handled so it stops bubbling to
    ''' ancestors.
    ''' </summary>
    Private Sub ComboBox_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus

        ZOnZValueChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Raises ZValueChanged but leaves SelectionChanged unhandled so it keeps bubbling.
    ''' </summary>
    Private Sub ComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles Me.SelectionChanged
        ZOnZValueChanged()
        e.Handled = False
    End Sub

    Public Property ZTextoSelectedItem() As String
        Get
            ' With no selection the typed Text is returned; otherwise SelectedValue converted to a
            ' string.
            If (Me.SelectedItem Is Nothing) Then
                Return Me.Text
            Else
                Return CStr(Me.SelectedValue)
            End If
        End Get
        Set(value As String)
            ' With nothing selected the setter changes nothing, even when the value is a valid
            ' item name.
            If (Me.SelectedValue Is Nothing) Then
                Return
            End If

            If Not String.IsNullOrWhiteSpace(value) Then

                Dim bolFound As Boolean = False
                ' The lookup ignores case, so "NONE" matches the item "None"; the flag only
                ' chooses between assigning SelectedValue with the value as given and falling back
                ' to Text.
                For i As Integer = 0 To Me.Items.Count - 1
                    Dim item As String = CStr(Me.Items(i))
                    If String.Equals(item.ToLower(), value.ToLower()) Then
                        bolFound = True
                        Exit For
                    End If
                Next

                If bolFound Then
                    Me.SelectedValue = value
                Else
                    Me.Text = value
                End If
            End If
        End Set
    End Property

    Public Property ZValorEnumeracion() As LayerModelo.SortOrderE
        Get

            ' CStr of Nothing stays Nothing, so no selection maps to SortOrderE.None and never
            ' reaches Enum.Parse.
            Dim strValorSeleccion As String = CStr(Me.SelectedItem)
            Dim enumerationType = GetType(LayerModelo.SortOrderE)
            If strValorSeleccion Is Nothing Then
                Return LayerModelo.SortOrderE.None
            Else
                Return CType([Enum].Parse(enumerationType, strValorSeleccion), LayerModelo.SortOrderE)
            End If
        End Get
        Set(value As LayerModelo.SortOrderE)

            ' ToString gives the enum name, which equals the string item CargaItems added for a
            ' named value.
            Me.SelectedItem = value.ToString()
        End Set
    End Property

    Public Property Memento() As ComboBoxMemento
        Get
            ' GetCurrentMethod inside this getter has this class as DeclaringType, so the key is
            ' "ComboBoxOrdenacionAscendente", the same key CaretakerMemento reads.
            Return New ComboBoxMemento With {
                .ClaveMemento = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                .IsEditable = IsEditable,
                .IsReadOnly = IsReadOnly,
                .SelectedIndex = Me.SelectedIndex,
                .TextoSelectedItem = ZTextoSelectedItem
            }
        End Get
        Set(value As ComboBoxMemento)
            ' A null memento leaves the control unchanged.
            If value Is Nothing Then
                Return
            End If
            IsEditable = value.IsEditable
            IsReadOnly = value.IsReadOnly
            ' The index goes first because the ZTextoSelectedItem setter does nothing unless
            ' something is selected.
            Me.SelectedIndex = value.SelectedIndex
            ZTextoSelectedItem = value.TextoSelectedItem
        End Set

    End Property

    Public Property CaretakerMemento() As ComboBoxMemento
        Get
            Dim oCaretaker As New ComboBoxComponerNombreCaretaker()
            Dim strClaveMemento As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            'restore values
            Return oCaretaker.LeerDatosDeIni(strClaveMemento)

        End Get
        Set(value As ComboBoxMemento)
            Dim oCaretaker As New ComboBoxComponerNombreCaretaker()
            oCaretaker.GuardarDatosEnIni(value) 'sabe como almacenarlo

        End Set
    End Property

    Public Sub CaretakerGuardarMemento()
        ' Snapshots the current state and hands it to the caretaker through the CaretakerMemento
        ' setter.
        CaretakerMemento = Memento ' store values
    End Sub

    Public Sub CaretakerRestaurarMemento()
        ' Reads the stored memento for this class's key and applies it through the Memento setter;
        ' if the caretaker returns Nothing, nothing changes.
        Memento = CaretakerMemento
    End Sub

End Class
