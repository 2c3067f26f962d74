' Builds a fixed multi-line Spanish description of the application the first time it is requested
' and keeps it in a shared field, so later requests return the stored text without rebuilding it.
Imports System.IO
Imports System.Globalization

Namespace Util.Menus
    Public Class TextoDescripcionAplicacion

        ''' <summary>
        ''' Shared cache for the description text; it stays Nothing until GetDescripcion first fills
        ''' it, and every caller in the process then reads the same value.
        ''' </summary>
        Private Shared campoTextoDescripcion As String

        ''' <summary>
        ''' Devuelve el Texto explicando la utilideda de la aplicación
        ''' </summary>
        ''' <returns>String (texto multilínea)</returns>
        Public Shared Function GetDescripcion() As String

            ' The text is built only while the cache is Nothing, empty or whitespace; because the
            ' built text is never blank, building happens on the first call only.
            If String.IsNullOrWhiteSpace(campoTextoDescripcion) Then
                ' Each WriteLine ends its line with the platform newline, so the result has one
                ' line per call, including the empty ones used as spacing.
                Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("")
                    sw.WriteLine(" ************************************************************ ")
                    sw.WriteLine(" **   Herramienta     Cambio nombres de imágenes Ineitor   ** ")
                    sw.WriteLine(" ************************************************************ ")
                    sw.WriteLine("")
                    sw.WriteLine("Esta herramienta esta diseñada para cambiar los nombres de un grupo de imágenes dándoles un numero de orden correlativo")
                    sw.WriteLine("")
                    sw.WriteLine("Una pequeña historia")
                    sw.WriteLine("Soy un aficionado a la fotografía : -) y (evidentemente) disparo muchas fotos")
                    sw.WriteLine("")
                    sw.WriteLine("A la hora de archivarlas, he decidido guardarlas en carpetas, cada una de ellas con la fecha y el sitio donde están tomadas ( para poder buscarlas visualmente de forma rápida)")
                    sw.WriteLine("Ejemplo [2021-08-22_Zaragoza_PlazaPilar]")
                    sw.WriteLine("")
                    sw.WriteLine("Las imágenes las guardo (en su carpeta) con el siguiente criterio fecha, numero de orden situación.")
                    sw.WriteLine("Ejemplo")
                    sw.WriteLine("2021-08-22-001_Zaragoza_Plaza del pilar")
                    sw.WriteLine("")
                    sw.WriteLine("Esta herramienta muestra de las imágenes y permite ordenarlas por nombre, fecha de toma, cámara, etc, y después, a las (imágenes) seleccionadas, se les (puede) cambia el nombre usando una pantalla que permite introducir de forma fácil las palabras y los criterios que compondrán el nombre de la foto.")
                    sw.WriteLine("")
                    sw.WriteLine("")
                    sw.WriteLine("Una Advertencia:")
                    sw.WriteLine("Esta herramienta esta diseñada para cubrir MIS necesidades. Si a ti te pude servir me alegrare mucho.")

                    sw.WriteLine("")
                    sw.WriteLine("")

                    sw.WriteLine("-----------------------------------")
                    sw.WriteLine("Zaragoza 16 de Febrero de 2022")

                    sw.Flush()
                    ' The text is read inside the Using block, while the writer is still open, and
                    ' stored in the shared cache.
                    campoTextoDescripcion = sw.ToString()
                End Using
            End If

            ' Later calls skip the building block and return this same stored string.
            Return campoTextoDescripcion
        End Function
    End Class
End Namespace
