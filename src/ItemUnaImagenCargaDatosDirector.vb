Imports System.Collections.ObjectModel
Imports System.IO
Imports H_RenameImagenes2021.Util.Net
Imports H_RenameImagenes2021.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo

''' <summary>
''' Clase que contiene la opción de menú de carga de datos de la imagen.
''' Existe más de una opción de carga de la imagen, por lo que no hay una clase fija, sino que diferentes directores la usan con la fábricación
''' desde la factoría directora: FactoriaDirectoresLstFics2ItemUnaImagen
''' Esto genera un modelo que ejecuta el trabajo. La logica del trabajo está en el modelo
''' 
''' Esta clase se utiliza como director de orquesta - Creación del comando 
''' 
''' 1) Carga ficheros imagenes y los plasma en pantalla
''' 2) Calcula la miniatura a partir de la imagen
''' 3) Calcular los datos EXIF en pantalla
''' </summary>
Public Class ItemUnaImagenCargaDatosDirector
    Inherits ModeloBase
    Implements ICommandSencilla

    ''' <summary>
    ''' Raises PropertyChanged on every assignment, even when the same list is assigned again.
    ''' </summary>
    Private campoListaFicherosInicialOfFileInfo As List(Of FileInfo)
    Public Property ListaFicherosInicialOfFileInfo As List(Of FileInfo)
        Get
            Return campoListaFicherosInicialOfFileInfo
        End Get
        Set(value As List(Of FileInfo))
            campoListaFicherosInicialOfFileInfo = value
            MyBase.OnPropertyChanged("ListaFicherosInicialOfFileInfo")
        End Set
    End Property

    Private campoListaImagenesFinalOfItemUnaImagen As List(Of ItemUnaImagen)
    Public Property ListaImagenesFinalOfItemUnaImagen As List(Of ItemUnaImagen)
        Get
            Return campoListaImagenesFinalOfItemUnaImagen
        End Get
        Set(value As List(Of ItemUnaImagen))
            campoListaImagenesFinalOfItemUnaImagen = value
            MyBase.OnPropertyChanged("ListaImagenesFinalOfItemUnaImagen")
        End Set
    End Property

    '
    '================================================================
    '  Constructor
    '================================================================
    '
#Region " Constructor "
    ''' <summary>
    ''' Both lists start empty, so after construction they are never Nothing unless the list-taking
    ''' constructor is passed Nothing.
    ''' </summary>
    Protected Sub New()
        ListaFicherosInicialOfFileInfo = New List(Of FileInfo)
        ListaImagenesFinalOfItemUnaImagen = New List(Of ItemUnaImagen)
    End Sub
    Public Shared Function CreateNew() As ItemUnaImagenCargaDatosDirector
        Return New ItemUnaImagenCargaDatosDirector()
    End Function
    Public Shared Function Create(ByVal paramListaFicherosInicialFI As List(Of FileInfo)) As ItemUnaImagenCargaDatosDirector
        Return New ItemUnaImagenCargaDatosDirector(paramListaFicherosInicialFI)
    End Function
    Public Shared Function Create(ByVal paramListaFicherosInicialObservable As ObservableCollection(Of FileInfo)) As ItemUnaImagenCargaDatosDirector
        Return New ItemUnaImagenCargaDatosDirector(paramListaFicherosInicialObservable)
    End Function

    ''' <summary>
    ''' Stores the caller's list itself, not a copy, so later changes to that list change what this
    ''' command loads.
    ''' </summary>
    Public Sub New(ByVal paramListaFicherosInicialFI As List(Of FileInfo))
        Me.New
        Me.ListaFicherosInicialOfFileInfo = paramListaFicherosInicialFI
    End Sub
    ''' <summary>
    ''' Copies the items at construction time, so later changes to the observable collection do not
    ''' reach this command. A Nothing collection throws in the For Each.
    ''' </summary>
    Public Sub New(ByVal paramListaFicherosInicialObservable As ObservableCollection(Of FileInfo))
        Me.New()
        Me.ListaFicherosInicialOfFileInfo.Clear()
        For Each itemFichero In paramListaFicherosInicialObservable
            ListaFicherosInicialOfFileInfo.Add(itemFichero)
        Next
    End Sub
#End Region

    '
    '================================================================
    '      ICommandSencilla - Implementacion
    '================================================================
    '
#Region "ICommandSencilla - COMMAND - Implementación "

    Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

    ''' <summary>
    ''' Starts at True, so the first CanExecute call raises CanExecuteChanged only when the answer
    ''' is False.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True '--> Hay que ponerlo a TRUE.  En Evento CanExecuteChanged

    ''' <summary>
    ''' Puede ejecutarse - Control por código para desactivar el botón
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim paramCanExecuteActual As Boolean = True

        '---------------------------------------------
        'Reglas para determinar si se ejecuta el COMMAND
        If (ListaFicherosInicialOfFileInfo Is Nothing) OrElse (ListaFicherosInicialOfFileInfo.Count < 1) Then
            paramCanExecuteActual = False
        End If

        '------------------------------------------------------------------
        '-- Chequeo si ha habido cambios e informo a quien me llama.
        'Cuando informo, llama al "Get" de esta funcion:  CanExecute
        If Not Object.Equals(campoCanExecuteAnterior, paramCanExecuteActual) Then
            campoCanExecuteAnterior = paramCanExecuteActual

            RaiseEvent CanExecuteChanged(Me, New EventArgs()) '#      INFORMO QUE SE HA CAMBIADO EL VALOR
        End If

        Return paramCanExecuteActual
    End Function

#End Region

    '
    '================================================================
    '  Fase de ejecución
    '================================================================
    '
#Region "Fase de ejecución"
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        Call HacerElTrabajoCargaDatosImagenes()
    End Sub

    Private Sub HacerElTrabajoCargaDatosImagenes()
        ' Returns silently when there is nothing to load, unlike the EXIF step, which throws in
        ' the same case.
        If (CanExecute() = False) Then Exit Sub


        '
        '------------------------------------------------\
        '   Leo las imagenes seleccionadas
        '-----------------------------------------------
        Dim colImagenesCqs = New ColeccionSeleccionImagenesCqs()
        ' Hands over the same list reference, not a copy.
        colImagenesCqs.ListaFicherosInicialFI = Me.ListaFicherosInicialOfFileInfo
        colImagenesCqs.ExecuteTrabajo()

        '
        '------------------------------------------------\
        '   Las paso a lista
        '-----------------------------------------------
        ' A new list on every run, so a second run does not add the images again.
        ListaImagenesFinalOfItemUnaImagen = New List(Of ItemUnaImagen)
        For Each unFichero As FileInfo In colImagenesCqs.ListaFicherosImagenesFinalFI
            ListaImagenesFinalOfItemUnaImagen.Add(New ItemUnaImagen(unFichero))
        Next

        '
        '------------------------------------------------\
        '   Calculo las miniaturas
        '-----------------------------------------------
        If (ListaImagenesFinalOfItemUnaImagen.Count > 0) Then
            ' One thumbnail helper and one EXIF helper are reused for every image, and both are
            ' disposed at End Using even if an image throws.
            Using imagenMiniaturaCQS = ImagenCalculaMiniaturaCqs.CreateNew
                '
                ' Proceso el calculo de la miniatura con su director
                Using calculoExifCqs = ImagenCalculoDeSusMetadatosCqs.CreateNew()

                    ' An index loop is used because each entry is replaced below; assigning to a
                    ' List(Of T) entry inside a For Each over that list throws
                    ' InvalidOperationException.
                    For i = 0 To ListaImagenesFinalOfItemUnaImagen.Count - 1
                        Dim unaImagen = ListaImagenesFinalOfItemUnaImagen.Item(i)
                        ' A Nothing entry stops the whole batch, leaving the later images without
                        ' thumbnail or EXIF data.
                        If unaImagen Is Nothing Then Throw New ArgumentNullException("Control paranoico -  Esto es un error no computable :-) ")

                        '-  Miniatura
                        imagenMiniaturaCQS.NombreFichero = unaImagen.NombreFicheroORIGINAL
                        imagenMiniaturaCQS.ExecuteTrabajo()
                        ' The thumbnail is set before the EXIF step, which receives this item and
                        ' hands back a Clone that then replaces the list entry.
                        unaImagen.ImagenMiniatura = imagenMiniaturaCQS.GetImagenMiniatura

                        '-  EXIF
                        calculoExifCqs.UnaImagen = unaImagen
                        calculoExifCqs.ExecuteTrabajo()
                        ' This is the Clone from the EXIF step, not the object read from the list.
                        unaImagen = calculoExifCqs.UnaImagen

                        ' Without this write-back the list would keep the item without the EXIF
                        ' fields, because they were written on the Clone.
                        ListaImagenesFinalOfItemUnaImagen.Item(i) = unaImagen

                    Next
                End Using
            End Using
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Setting the lists to Nothing goes through the property setters, so bound views get
    ''' PropertyChanged and see Nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not IsDisposed Then
            If paramQuienMeLLama Then
                '--Borro el objeto 1
                If Me.ListaFicherosInicialOfFileInfo IsNot Nothing Then
                    Me.ListaFicherosInicialOfFileInfo = Nothing
                End If

                '--Borro el objeto 2
                If Me.ListaImagenesFinalOfItemUnaImagen IsNot Nothing Then
                    Me.ListaImagenesFinalOfItemUnaImagen = Nothing
                End If

            End If
            'Tengo que borrar objetos no controlados, si los hubiera
            MyBase.Dispose(True)

        End If
    End Sub

End Class
