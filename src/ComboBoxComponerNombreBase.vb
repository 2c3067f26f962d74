' An abstract editable WPF ComboBox offering five fixed naming options, whose state is saved and
' restored through a memento that derived classes supply. Selection changes, key releases and
' assignments to ZTextoSelectedItem all lead into ZOnZValueChanged. That method first writes the
' current Memento into CaretakerMemento and then raises the bubbling ZValueChanged routed event.
' Choosing the first item clears the selection and leaves the box editable for free text, while
' any later item locks it to the list. A flag suppresses the selection handler while the code
' itself changes items or selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public MustInherit Class ComboBoxComponerNombreBase
    Inherits ComboBox

    ''' <summary>
    ''' While True, the SelectionChanged handler returns at once. It is set around item loading and
    ''' around the reset to -1, so those changes made by the code neither recurse nor save.
    ''' </summary>
    Private SemaforoEventoChagedAnulado As Boolean

    Public MustOverride Property Memento As ComboBoxMemento
    Public MustOverride Property CaretakerMemento As ComboBoxMemento

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ComboBoxComponerNombreBase))
    ''' <summary>
    ''' The RaiseEvent block is empty, so a VB RaiseEvent on this event does nothing;
    ''' ZOnZValueChanged raises it through the routed event system instead.
    ''' </summary>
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
    ''' Saving comes before raising, so the stored state is already updated when listeners run.
    ''' </summary>
    Protected Sub ZOnZValueChanged()
        CaretakerGuardarMemento()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    Public Sub New()
        MyBase.New
        CargaItems()
    End Sub
    Private Sub CargaItems()
        SemaforoEventoChagedAnulado = True

        IsEditable = True
        IsReadOnly = False
        IsTextSearchEnabled = False

        HorizontalAlignment = HorizontalAlignment.Stretch
        VerticalAlignment = VerticalAlignment.Stretch

        Me.Items.Add("Cd. sel. usuario")
        Me.Items.Add("Número de secuencia")
        Me.Items.Add("Fecha/hora de toma")
        Me.Items.Add("Nombre de archivo original")
        Me.Items.Add("Fecha/hora actual")

        SemaforoEventoChagedAnulado = False
    End Sub

    ''' <summary>
    ''' This fires on every key release, so typed text is saved keystroke by keystroke. Marking the
    ''' shared Preview args handled also keeps ordinary KeyUp handlers from receiving the key.
    ''' </summary>
    Private Sub ComboBoxComponerNombreBase_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyUp
        ZOnZValueChanged()
        e.Handled = True
    End Sub
    Private Sub ComboBoxHeredado_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles Me.SelectionChanged

        If SemaforoEventoChagedAnulado Then Return

        ' Index 0 acts as a prompt for free text. Picking it resets SelectedIndex to -1 under the
        ' flag, so the check below sees -1, makes the box editable and raises nothing.
        If SelectedIndex = 0 Then
            SemaforoEventoChagedAnulado = True
            SelectedIndex = -1
            SemaforoEventoChagedAnulado = False
        End If

        ' Only entries 1 to 4 lock the box and persist. At -1 the box stays editable and nothing
        ' is saved until a key is released.
        If SelectedIndex < 1 Then
            IsEditable = True
            IsReadOnly = False
        Else
            IsEditable = False
            IsReadOnly = False

            ZOnZValueChanged()
        End If
        e.Handled = False
    End Sub
    Public Property ZTextoSelectedItem() As String
        Get
            ' The typed text is returned when nothing is selected.
            If SelectedItem Is Nothing Then
                Return Me.Text
            Else
                Return CStr(Me.SelectedValue)
            End If
        End Get
        Set(value As String)

            ' Blank input is ignored and raises nothing. The search compares lower-cased text, so
            ' "fecha/hora actual" selects index 4. A match changes SelectedIndex, which runs the
            ' selection handler, so ZValueChanged can fire once there and again below.
            If Not String.IsNullOrWhiteSpace(value) Then

                Dim intId As Integer
                Dim found As Boolean = False
                For intId = 0 To Me.Items.Count - 1 Step 1
                    Dim itemString As String = CStr(Me.Items(intId))
                    If String.Equals(itemString.ToLower, value.ToLower) Then
                        found = True
                        Exit For
                    End If
                Next intId
                ' After Exit For, intId still holds the matching index; input with no match
                ' becomes free text instead.
                If found Then
                    Me.SelectedIndex = intId
                Else
                    Text = value
                End If

                ZOnZValueChanged()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies the live state into the derived class's store; restoring goes back through the
    ''' Memento setter.
    ''' </summary>
    Public Sub CaretakerGuardarMemento()
        CaretakerMemento = Memento
    End Sub
    Public Sub CaretakerRestaurarMemento()
        Memento = CaretakerMemento
    End Sub
End Class
