' Reorders a collection of image items by one chosen key (file name, extension, full name,
' creation date, one of several Exif values, or file size), ascending or descending.
' OrdenarFactory picks a private helper from the key enum, and that helper picks the direction.
' The helper returns a deferred LINQ query over the input. OrdenarFactory then runs that query
' while copying each item into a brand-new collection, clearing IsSelected on each item as it
' goes. The input collection's own order is never changed.
Option Explicit On
Option Strict On


Imports Dll_Wpf_UC_Libreria_2020.Util.Enumeraciones




Namespace LayerModelo
''' <summary>
''' A holder of shared functions only. The private constructor means no instance of it can be
''' created.
''' </summary>
Public NotInheritable Class ColeccionObservableFabricaOrdenaciones

    ''' <summary>
    ''' Blocks instantiation, so every use has to go through the shared OrdenarFactory.
    ''' </summary>
    Private Sub New()


    End Sub

    ''' <summary>
    ''' Returns a new collection, never the one passed in, so a caller must keep the return value to
    ''' see the new order. With an empty input the result is an empty collection. An enum value with
    ''' no Case throws EnumeracionElseException2020 before any collection is built.
    ''' paramColeccionQueSeOrdena is only read, so the caller's variable still points to its
    ''' original, unreordered collection.
    ''' </summary>
    Public Shared Function OrdenarFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen,
                                           paramFormaOrdenar As OrdenarFotosPorE,
                                           paramTipoOrdenacion As SortOrderE) As ColeccionObservableOfItemUnaImagen


        ' Every Case below either assigns this or throws, so it is never Nothing by the time the
        ' copy loop runs.
        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen) = Nothing


        Select Case paramFormaOrdenar

            ' No sort is applied, but the items still go through the copy loop below. The result
            ' is a new collection in the original order with every IsSelected cleared.
            Case OrdenarFotosPorE.None
                'no se hace nada es IEnumerable(of ItemUnaImagen)
                ColeccionOrdenada = paramColeccionQueSeOrdena


            ' Sorts on Name alone, which is compared as text, not as a number. So "IMG_10.jpg"
            ' comes before "IMG_9.jpg" ascending, because '1' sorts below '9'.
            Case OrdenarFotosPorE.SoloElNombre
                ColeccionOrdenada = OrdenarBySoloElNombreFicheroFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)


            ' Only the extension is compared. Items that share an extension keep their relative
            ' input order, because LINQ Order By is a stable sort.
            Case OrdenarFotosPorE.Extension
                ColeccionOrdenada = OrdenarByExtensionFicheroFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)


            ' Compares the whole FullName string character by character, so the name part only
            ' decides the order among items whose preceding characters are equal.
            Case OrdenarFotosPorE.NombreCompleto
                ColeccionOrdenada = OrdenarByNombreCompletoFicheroFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.FechaCreacionFichero
                ColeccionOrdenada = OrdenarByFechaCreacionFicheroFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)


            Case OrdenarFotosPorE.ExifDistanciaFocal
                ColeccionOrdenada = OrdenarByExifDistanciaFocalFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifEquipoFabricante
                ColeccionOrdenada = OrdenarByExifEquipoFabricanteFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifEquipoModelo
                ColeccionOrdenada = OrdenarByExifEquipoModeloFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifFechaTomaImagen
                ColeccionOrdenada = OrdenarByExifFechaTomaImagenFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifTiempoExposicion
                ColeccionOrdenada = OrdenarByExifTiempoExposicionFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifValorAperturaDiafragmaFNumber
                ColeccionOrdenada = OrdenarByExifValorAperturaDiafragmaFNumberFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifVelocidadISO
                ColeccionOrdenada = OrdenarByExifVelocidadISOFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifHeight
                ColeccionOrdenada = OrdenarByExifHeightFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.ExifWidth
                ColeccionOrdenada = OrdenarByExifWidthFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)

            Case OrdenarFotosPorE.TamañoImagen

                ColeccionOrdenada = OrdenarByFITamañoFactory(paramColeccionQueSeOrdena, paramTipoOrdenacion)
            ' Reached only by a value outside the listed cases, for example an integer cast to the
            ' enum. The exception carries that value.
            Case Else
                Throw New EnumeracionElseException2020(paramFormaOrdenar)
        End Select


        ' The copy goes into a fresh instance, so anything bound to the old collection does not
        ' see this reordering.
        Dim NuevaColeccion As ColeccionObservableOfItemUnaImagen = New ColeccionObservableOfItemUnaImagen

        ' This loop is where the deferred query from the helper actually runs and sorts. An
        ' exception thrown by a sort key, such as reading Name from an item whose
        ' NombreFicheroORIGINAL is Nothing, surfaces here rather than inside the helper. Order By
        ' reads the whole source before yielding its first item, so adding to NuevaColeccion
        ' during the loop does not disturb the enumeration.
        For Each unFile As ItemUnaImagen In ColeccionOrdenada
            ' Every returned item leaves unselected, whatever its state before the call. This
            ' holds on every path, including the unsorted None path.
            unFile.IsSelected = False

            NuevaColeccion.Add(unFile)
        Next

        ' Returns the items in sorted order inside the new collection.
        Return NuevaColeccion

    End Function


    ''' <summary>
    ''' Like every helper below, this builds but does not run a LINQ query over the input. Nothing
    ''' is sorted until OrdenarFactory enumerates it. SortOrderE.None and Ascendente produce the
    ''' same query, and Descendente reverses it. Any other direction value throws at once, before a
    ''' query exists.
    ''' </summary>
    Private Shared Function OrdenarBySoloElNombreFicheroFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            ' None is treated exactly like Ascendente. Names "b", "a", "c" come out as "a", "b",
            ' "c".
            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.Name
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.Name
                                    Select aFile

            ' For the same input, Descending yields "c", "b", "a". Items with equal names still
            ' keep their input order relative to each other.
            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.Name Descending
                                    Select aFile

            ' Thrown while the helper itself runs, so OrdenarFactory never reaches its copy loop
            ' and no new collection is produced.
            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        ' Returns the unexecuted query. Each enumeration of it would sort again from the current
        ' contents of the input.
        Return ColeccionOrdenada


    End Function
    ''' <summary>
    ''' Orders by the extension text only. None and Ascendente both sort ascending. Items without an
    ''' extension would compare as the shortest text, if Extension is empty for them.
    ''' </summary>
    Private Shared Function OrdenarByExtensionFicheroFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.Extension
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.Extension
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.Extension Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function
    ''' <summary>
    ''' Orders by FullName as plain text. None falls back to ascending, as in the other helpers.
    ''' </summary>
    Private Shared Function OrdenarByNombreCompletoFicheroFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.FullName
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.FullName
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINAL.FullName Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by the stored creation date of the original file, not by any Exif date. Two items
    ''' with identical dates keep their input order.
    ''' </summary>
    Private Shared Function OrdenarByFechaCreacionFicheroFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINALFechaCreacion
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINALFechaCreacion
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.NombreFicheroORIGINALFechaCreacion Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by ExifDistanciaFocal with the default comparer of its type. If that type allows
    ''' Nothing, those items come first ascending and last descending.
    ''' </summary>
    Private Shared Function OrdenarByExifDistanciaFocalFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifDistanciaFocal
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifDistanciaFocal
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifDistanciaFocal Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function


    ''' <summary>
    ''' Orders by the manufacturer value as text. Items with equal manufacturers keep their input
    ''' order, so a caller can sort by model first and by manufacturer second to group models within
    ''' each manufacturer.
    ''' </summary>
    Private Shared Function OrdenarByExifEquipoFabricanteFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            ' As in every helper, None gives the same ascending query as Ascendente.
            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifEquipoFabricante
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifEquipoFabricante
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifEquipoFabricante Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by the Exif model value. The comparison and the None-as-ascending rule match the
    ''' manufacturer helper above.
    ''' </summary>
    Private Shared Function OrdenarByExifEquipoModeloFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifEquipoModelo
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifEquipoModelo
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifEquipoModelo Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by the Exif capture date. This can differ from the creation-date order above, because
    ''' that one reads a different property.
    ''' </summary>
    Private Shared Function OrdenarByExifFechaTomaImagenFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifFechaTomaImagen
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifFechaTomaImagen
                                    Select aFile

            ' Newest capture date first, when the property holds dates.
            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifFechaTomaImagen Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by ExifTiempoExposicion with its type's default comparison. If it is stored as text,
    ''' values compare character by character rather than by numeric length of exposure.
    ''' </summary>
    Private Shared Function OrdenarByExifTiempoExposicionFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifTiempoExposicion
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifTiempoExposicion
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifTiempoExposicion Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function


    ''' <summary>
    ''' Orders by the aperture value. Ascending puts the smallest stored value first, for example
    ''' 1.8 before 4 before 11 if the value is numeric.
    ''' </summary>
    Private Shared Function OrdenarByExifValorAperturaDiafragmaFNumberFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifValorAperturaDiafragmaFNumber
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifValorAperturaDiafragmaFNumber
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifValorAperturaDiafragmaFNumber Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function


    ''' <summary>
    ''' Orders by ExifVelocidadISO. With numeric values 800, 100 and 3200, ascending gives 100, 800,
    ''' 3200 and Descending gives 3200, 800, 100.
    ''' </summary>
    Private Shared Function OrdenarByExifVelocidadISOFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifVelocidadISO
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifVelocidadISO
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifVelocidadISO Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function


    ''' <summary>
    ''' Orders by the Exif height. Items with equal heights keep their input order, so a width sort
    ''' followed by a height sort leaves width as the tie-breaker.
    ''' </summary>
    Private Shared Function OrdenarByExifHeightFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifHeight
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifHeight
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifHeight Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by the Exif width, with the same direction rules as the height helper.
    ''' </summary>
    Private Shared Function OrdenarByExifWidthFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifWidth
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifWidth
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.ExifWidth Descending
                                    Select aFile

            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

    ''' <summary>
    ''' Orders by TamañoDelFicheroORIGINAL. With numeric sizes 300, 1200 and 50, ascending gives 50,
    ''' 300, 1200 and Descending gives 1200, 300, 50.
    ''' </summary>
    Private Shared Function OrdenarByFITamañoFactory(ByRef paramColeccionQueSeOrdena As ColeccionObservableOfItemUnaImagen, paramTipoOrdenacion As SortOrderE) As IEnumerable(Of ItemUnaImagen)


        Dim ColeccionOrdenada As IEnumerable(Of ItemUnaImagen)

        Select Case paramTipoOrdenacion

            Case SortOrderE.None
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.TamañoDelFicheroORIGINAL
                                    Select aFile

            Case SortOrderE.Ascendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.TamañoDelFicheroORIGINAL
                                    Select aFile

            Case SortOrderE.Descendente
                ColeccionOrdenada = From aFile In paramColeccionQueSeOrdena
                                    Order By aFile.TamañoDelFicheroORIGINAL Descending
                                    Select aFile

            ' As in the other helpers, an unknown direction value throws here at call time, not
            ' during the later enumeration.
            Case Else
                Throw New EnumeracionElseException2020(paramTipoOrdenacion)
        End Select

        Return ColeccionOrdenada


    End Function

End Class
End Namespace
