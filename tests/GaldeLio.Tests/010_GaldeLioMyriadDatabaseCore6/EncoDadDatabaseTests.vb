Imports System.IO
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' An EnCo DAD cut catalogue (CUTS.DBF) read by EncoDADDatabase into EncoCut, whose values the
    ''' EnCo parsers read.
    ''' </summary>
    Public Class EncoDadDatabaseTests
        Implements IDisposable

        Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath, "enco-" & Guid.NewGuid.ToString("N"))
        Private Const FIELD_WIDTH As Integer = 20

        Public Sub New()
            Directory.CreateDirectory(_Folder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Directory.Delete(_Folder, True)
        End Sub

        ''' <summary>
        ''' Writes a dBASE III table of character fields; a record whose first value is "*" is
        ''' marked deleted.
        ''' </summary>
        Private Sub WriteDbf(name As String, fields() As String, ParamArray records()() As String)
            Using writer As New BinaryWriter(File.Create(Path.Combine(_Folder, name)))
                writer.Write(New Byte() {3, 126, 1, 1})
                writer.Write(records.Length)
                writer.Write(CShort(32 + 32 * fields.Length + 1))
                writer.Write(CShort(1 + FIELD_WIDTH * fields.Length))
                writer.Write(New Byte(19) {})
                For Each field In fields
                    Dim nameBytes(10) As Byte
                    Text.Encoding.ASCII.GetBytes(field, 0, field.Length, nameBytes, 0)
                    writer.Write(nameBytes)
                    writer.Write(CByte(AscW("C"c)))
                    writer.Write(New Byte(3) {})
                    writer.Write(CByte(FIELD_WIDTH))
                    writer.Write(New Byte(14) {})
                Next
                writer.Write(CByte(&HD))
                For Each record In records
                    writer.Write(CByte(AscW(If(record(0) = "*", "*"c, " "c))))
                    For Each value In record.Skip(1)
                        writer.Write(Text.Encoding.ASCII.GetBytes(value.PadRight(FIELD_WIDTH)))
                    Next
                Next
                writer.Write(CByte(&H1A))
            End Using
        End Sub

        <Fact>
        Public Sub CutsInTheRangeAreReadWithTheirValuesParsed()
            WriteDbf("CUTS.DBF", {"CUT", "TITLE", "GROUP", "GROUP2", "STARTTIME", "RECORDDATE", "RECORDTIME", "DEFTRANS"},
                     {"", "1234", "  First song", "", "H_POP", "1.5", "03/15/24", "14:05:30", " s"},
                     {"*", "1500", "Deleted", "H_POP", "", "", "", "", ""},
                     {"", "2500", "Out of range", "H_POP", "", "", "", "", ""},
                     {"", "1999", "Last", "P_VT", "", "x", "3/15/24", "", "Q"})

            Dim cuts = New EncoDADDatabase(_Folder, Nothing).ReadCuts(1000, 1999)

            Assert.Equal({"1234", "1999"}, cuts.Select(Function(c) c.CUT))
            Dim first = cuts(0)
            Assert.Equal("First song", first.TITLE)
            Assert.Equal("H_POP", first.GetFirstGroup)
            Assert.Equal(TimeSpan.FromSeconds(1.5), first.StartTimeValue.Value)
            Assert.Equal(New Date(2024, 3, 15, 14, 5, 30), first.RecordDateTimeLocal.Value)
            Assert.Equal(EncoCut.EncoTransition.Segue, first.DefaultTransition)
            Dim last = cuts(1)
            Assert.Null(last.StartTimeValue)
            Assert.Null(last.RecordDateTimeLocal)
            Assert.Equal(EncoCut.EncoTransition.Unknown, last.DefaultTransition)
        End Sub

        <Fact>
        Public Sub AnOrdinaryCutsFileReadAfterAZeroPaddedOneIsNotTakenAsUnicode()
            ' A table of one short record is mostly zero bytes, which reads as UTF-16.
            WriteDbf("CUTS.DBF", {"CUT", "TITLE", "GROUP", "GROUP2", "STARTTIME", "RECORDDATE", "RECORDTIME", "DEFTRANS"},
                     {"", "1", "", "", "", "", "", "", ""})
            Dim database = New EncoDADDatabase(_Folder, Nothing)
            database.ReadCuts(Nothing, Nothing)
            WriteDbf("CUTS.DBF", {"CUT", "TITLE", "GROUP", "GROUP2", "STARTTIME", "RECORDDATE", "RECORDTIME", "DEFTRANS"},
                     {"", "1234", "  First song", "", "H_POP", "1.5", "03/15/24", "14:05:30", " s"},
                     {"", "2500", "Out of range", "H_POP", "", "", "", "", ""},
                     {"", "2501", "Out of range", "H_POP", "", "", "", "", ""},
                     {"", "2502", "Out of range", "H_POP", "", "", "", "", ""})

            Assert.Equal("First song", database.ReadCuts(1000, 1999).Single.TITLE)
        End Sub

    End Class

End Namespace
