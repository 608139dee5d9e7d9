' Holds one search result for data-contract serialization and turns its image address into a
' bitmap on first read, reusing it afterwards.
Imports System.Runtime.Serialization
Imports System.Windows.Media.Imaging

Namespace SmartInfo
    <DataContract>
    Public Class WikipediaResultItemClass

        ''' <summary>
        ''' With EmitDefaultValue off, a property left Nothing is omitted from the serialized
        ''' output.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        Public Property Text As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property Url As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property Description As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property Image As String

        Private _ImageBitmap As BitmapImage = Nothing
        Public ReadOnly Property ImageBitmap As BitmapImage
            Get
                If String.IsNullOrWhiteSpace(Image) Then
                    Return Nothing
                End If

                ' A failed load leaves the cache Nothing, so each later read tries again; a
                ' malformed or relative address makes the Uri constructor throw, which yields
                ' Nothing.
                If _ImageBitmap Is Nothing Then
                    Try
                        _ImageBitmap = New BitmapImage(New Uri(Image))
                    Catch ex As Exception

                    End Try
                End If

                Return _ImageBitmap
            End Get
        End Property
    End Class
End Namespace
