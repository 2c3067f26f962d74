' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: copy and rename one file.
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Varios

    ''' <summary>Copies NombreFicheroOriginal to NombreFicheroDestino; the outcome is in ResultadoValidacion.</summary>
    Public Class FileCopyCqs2021
        Implements IDisposable

        Public Enum AccionesSiExisteFicheroDestinoE
            ''' <summary>The copy fails when the target exists.</summary>
            AccionNoCopiarSiExiste
            ''' <summary>The copy takes a new name beside the target: "name - copia (n).ext".</summary>
            AccionCambiaNombreDestinoYaQueExiste
        End Enum

        Public Property AccionesSiExisteFicheroDestino As AccionesSiExisteFicheroDestinoE
        Public Property NombreFicheroOriginal As NombreDeFichero2020
        Public Property NombreFicheroDestino As NombreDeFichero2020
        Public ReadOnly Property ResultadoValidacion As ValidationResult

        Public Shared Function CreateNew() As FileCopyCqs2021
            Return New FileCopyCqs2021()
        End Function

        Public Sub ExecuteTrabajo()
            Try
                Dim destino = NombreFicheroDestino.FullName
                If File.Exists(destino) Then
                    If AccionesSiExisteFicheroDestino <> AccionesSiExisteFicheroDestinoE.AccionCambiaNombreDestinoYaQueExiste Then
                        _ResultadoValidacion = New ValidationResult(False, $"No se copia, ya existe [{destino}]")
                        Return
                    End If
                    Dim n = 1
                    Do
                        destino = Path.Combine(NombreFicheroDestino.Ruta, $"{NombreFicheroDestino.GetFileNameWithoutExtension} - copia ({n}){NombreFicheroDestino.Extension}")
                        n += 1
                    Loop While File.Exists(destino)
                End If
                File.Copy(NombreFicheroOriginal.FullName, destino)
                _ResultadoValidacion = New ValidationResult(True, $"Copiado [{NombreFicheroOriginal.FullName}] a [{destino}]")
            Catch ex As Exception
                _ResultadoValidacion = New ValidationResult(False, $"Error al copiar [{NombreFicheroOriginal?.FullName}]: {ex.Message}")
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Renames NombreFicheroOriginal to NuevoNombreDeFichero on disk; fails when the new name exists.</summary>
    Public Class FileRenameCqs2021
        Implements IDisposable

        Public Property NombreFicheroOriginal As NombreDeFichero2020
        Public Property NuevoNombreDeFichero As NombreDeFichero2020
        Public ReadOnly Property ResultadoValidacion As ValidationResult

        Public Shared Function CreateNew() As FileRenameCqs2021
            Return New FileRenameCqs2021()
        End Function

        Public Sub ExecuteTrabajo()
            Try
                File.Move(NombreFicheroOriginal.FullName, NuevoNombreDeFichero.FullName, False)
                _ResultadoValidacion = New ValidationResult(True, $"Renombrado [{NombreFicheroOriginal.FullName}] a [{NuevoNombreDeFichero.FullName}]")
            Catch ex As Exception
                _ResultadoValidacion = New ValidationResult(False, $"Error al renombrar [{NombreFicheroOriginal?.FullName}]: {ex.Message}")
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class FileCopyException
        Inherits Exception

        Public Sub New(original As NombreDeFichero2020, nuevo As NombreDeFichero2020, mensaje As String, inner As Exception)
            MyBase.New($"{mensaje} [{original?.FullName}] > [{nuevo?.FullName}]", inner)
        End Sub
    End Class

End Namespace
