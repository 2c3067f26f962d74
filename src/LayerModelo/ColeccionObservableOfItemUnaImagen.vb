Imports System.Collections.ObjectModel

Namespace LayerModelo
''' <summary>
''' Adding an item replaces the entry with the same original file name instead of creating a
''' duplicate.
''' </summary>
Public Class ColeccionObservableOfItemUnaImagen
    Inherits ObservableCollection(Of ItemUnaImagen)

#Region " Constructores "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal paramCollection As IEnumerable(Of ItemUnaImagen))
        MyBase.New(paramCollection)
    End Sub

    Public Sub New(ByVal paramList As List(Of ItemUnaImagen))
        MyBase.New(paramList)
    End Sub
#End Region


#Region "Extensiones de tipo COLLECTION "
    ''' <summary>
    ''' Extensión de Collections - Añade un elemento o lo modifica si ya existe
    ''' </summary>
    ''' <param name="paramItemFicheroNuevo"></param>
    ''' <remarks>Ejecuto la extensión de la clase: COLLECTION - ADD  ó  CHANGE</remarks>
    Public Overloads Sub Add(ByVal paramItemFicheroNuevo As ItemUnaImagen)
        UpdateFichero(paramItemFicheroNuevo)
    End Sub

    ''' <summary>
    ''' Actualizo el (los) diferentes valores en la posición donde ya esta el elemento ó lo añadimos con el nuevo elemento.
    ''' </summary>
    ''' <param name="paramItemFicheroNuevo"></param>
    ''' <remarks>Extensión de Collections - Añade un elemento o lo modifica si ya existe</remarks>
    Public Sub UpdateFichero(ByVal paramItemFicheroNuevo As ItemUnaImagen)
        ' An item without an original file name is dropped silently; a Nothing item throws
        ' NullReferenceException.
        If (paramItemFicheroNuevo.NombreFicheroORIGINAL Is Nothing) Then
            Exit Sub
        ElseIf (paramItemFicheroNuevo.NombreFicheroORIGINAL.IsEmpty()) Then
            Exit Sub
        End If

        Dim nombreCriterioDeBusqueda As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020 = paramItemFicheroNuevo.NombreFicheroORIGINAL
        Dim nombreRecorrido As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020
        '
        Dim numFinal As Integer = -1
        Dim isEncontrado As Boolean
        '
        '-------------
        For Each element As ItemUnaImagen In Me
            numFinal += 1
            nombreRecorrido = element.NombreFicheroORIGINAL
            '
            ' Buscador
            If Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020.Equals(nombreCriterioDeBusqueda, nombreRecorrido) Then
                isEncontrado = True
                Exit For
            End If

        Next
        '
        '--- Sustituyo o Añado el elemento en la posición correctta.
        If isEncontrado Then
            ' SetItem keeps the entry's position and raises a Replace notification.
            MyBase.SetItem(numFinal, paramItemFicheroNuevo)
        Else 'Si no se ha encontrado, significa que no ha habido coincidencia
            MyBase.Add(paramItemFicheroNuevo)
        End If
    End Sub

    Public Function ToListIsSelectedTrue() As List(Of ItemUnaImagen)
        Dim resutladoCollectionPasadaALista As New List(Of ItemUnaImagen)

        For Each unElementItem As ItemUnaImagen In Me
            If unElementItem.IsSelected Then
                resutladoCollectionPasadaALista.Add(unElementItem)
            End If
        Next

        Return resutladoCollectionPasadaALista
    End Function

    Public Function CountTodosLosFicherosSeleccionados() As Integer
        Dim numSeleccionados = 0

        For Each unElementItem As ItemUnaImagen In Me
            If unElementItem.IsSelected Then
                numSeleccionados += 1
            End If
        Next

        Return numSeleccionados
    End Function

    Public Function UnSelectAll() As Integer
        ' Returns how many items were selected before the call, not the collection size.
        Dim numSeleccionados = 0

        For Each unElementItem As ItemUnaImagen In Me
            If unElementItem.IsSelected Then
                unElementItem.IsSelected = False
                numSeleccionados += 1
            End If
        Next

        Return numSeleccionados
    End Function

    ''' <summary>
    ''' Returns Count, including the items that were already selected.
    ''' </summary>
    Public Function SelectAll() As Integer
        Dim numSeleccionados = 0

        For Each unElementItem As ItemUnaImagen In Me
            unElementItem.IsSelected = True
            numSeleccionados += 1
        Next

        Return numSeleccionados
    End Function
#End Region

    Public Function ToList() As List(Of ItemUnaImagen)
        Dim resultado As New List(Of ItemUnaImagen)
        For Each unElemento As ItemUnaImagen In Me
            resultado.Add(unElemento)
        Next

        Return resultado
    End Function

    ''' <summary>
    ''' Goes through the overloaded Add, so items of paramLista with the same original name collapse
    ''' into one entry holding the last of them, and nameless items are skipped.
    ''' </summary>
    Public Sub FromLista(ByVal paramLista As List(Of ItemUnaImagen))
        Me.Clear()

        For Each unElemento As ItemUnaImagen In paramLista
            Me.Add(unElemento)
        Next
    End Sub

End Class


End Namespace
