Imports System.IO

Namespace AdvertBreaks

    ''' <summary>
    ''' Storage for a station's advert breaks and their log files.
    ''' </summary>
    Public Class Storage

        Private ReadOnly _MyriadDatabase As MyriadDatabase

        Public Sub New(myriadDatabase As MyriadDatabase)
            _MyriadDatabase = myriadDatabase
        End Sub

        ''' <summary>
        ''' Returns the local working copy of an advert log file whose location is not local (FTP, Dropbox
        ''' or one combined file): the same file name in a folder of the temp folder kept for that
        ''' location type. A local location returns the filename as given.
        ''' </summary>
        Public Function GetLocalAdLogFilename(filename As String, locationType As LogFilesLocation.LocationTypeEnum) As StringResult
            Try
                If locationType = LogFilesLocation.LocationTypeEnum.Local OrElse filename = "" Then Return New StringResult(filename)
                Dim folder = Path.Combine(Path.GetTempPath(), "AdvertLogs", locationType.ToString)
                Directory.CreateDirectory(folder)
                Return New StringResult(Path.Combine(folder, Path.GetFileName(filename)))
            Catch ex As Exception
                Return New StringResult(New BooleanResult(ex))
            End Try
        End Function

    End Class

End Namespace
