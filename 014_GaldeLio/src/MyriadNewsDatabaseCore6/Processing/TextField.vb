' Describes where a single field sits inside a block of text, and both reads and writes it.
' GetField narrows the source step by step (HTML table cell, then line, start column and prefix,
' then length and suffix). It then post-processes the result with space replacement, optional HTML
' stripping and case correction, and records the field's start and end positions in the original
' text. SetField runs the reverse path: it formats and re-cases a value and places it at a fixed
' line and column of a destination string. Settings round-trip through XElement, and each setter
' raises PropertyChanged, most of them also marking the instance as edited.
Imports GaldeLio.Common6
Imports HtmlAgilityPack
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MyriadNewsDatabaseCore6.Processing
    Public Class TextField
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' How extracted or written text is re-cased; UpperLowerCase maps to VB proper case, which
        ''' capitalises the first letter of each word and lowercases the rest.
        ''' </summary>
        Public Enum CorrectCaseEnum As Integer
            None
            UpperCase
            LowerCase
            UpperLowerCase
        End Enum

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises PropertyChanged without touching IsEdited; the IsEdited and ReplaceSpaces setters
        ''' use it.
        ''' </summary>
        Protected Friend Overloads Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
        ''' <summary>
        ''' Sets IsEdited first, so when it was False listeners receive an IsEdited notification
        ''' before the one for the property that actually changed.
        ''' </summary>
        Protected Friend Overloads Sub NotifyEditedPropertyChanged(propName As String)
            Me.IsEdited = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


        ''' <summary>
        ''' FindCellNumber searches for these markers case-insensitively; the start marker has no
        ''' closing bracket, so cells with attributes such as &lt;td class=...&gt; still match.
        ''' </summary>
        Private Const CELL_START = "<td"
        Private Const CELL_END = "</td"

        ''' <summary>
        ''' Processed forms of the Raw* settings, rebuilt by ProcessTextFieldChars in the Raw*
        ''' setters and used for searching and writing.
        ''' </summary>
        Private _Prefix, _Suffix, _PadChar As String
        Private _HtmlDoc As HtmlDocument
        ''' <summary>
        ''' 1-based start of the last extracted field in the text passed to GetField, and the
        ''' position just past its end; both are reset to 0 at the start of each GetField call.
        ''' </summary>
        Private _LastStartPosition As Integer, _LastEndPosition As Integer

        Private _IsEdited As Boolean
        Private _CorrectCase As CorrectCaseEnum = CorrectCaseEnum.None
        ''' <summary>
        ''' Raw strings that GetField and SetField each replace with a space; they pass through
        ''' ProcessTextFieldChars at use time, not when stored.
        ''' </summary>
        Private _replaceSpaces As New List(Of String)

        Private _FieldFormat As String
        Private _FieldType As String

        ''' <summary>
        ''' Nothing means the setting is unused; comparing a Nothing nullable yields Nothing, which
        ''' If treats as False, so the "&gt; 0" checks in GetField and SetField skip unset values.
        ''' </summary>
        Private _HtmlCellNumber As Integer?
        Private _Start As Integer?
        Private _Length As Integer?
        Private _LineNumber As Integer?

        'Settings entered by user
        Private _RawPrefix, _RawSuffix, _RawPadChar As String

        Private _SupportsHtml As Boolean
        Private _AllowMissingSuffix As Boolean

        Public Property IsEdited() As Boolean
            Get
                Return Me._IsEdited
            End Get
            Set(ByVal value As Boolean)
                If Not Me._IsEdited.Equals(value) Then
                    Me._IsEdited = value
                    Me.NotifyPropertyChanged("IsEdited")
                End If
            End Set
        End Property
        Public Property CorrectCase() As CorrectCaseEnum
            Get
                Return Me._CorrectCase
            End Get
            Set(ByVal value As CorrectCaseEnum)
                If Not Me._CorrectCase.Equals(value) Then
                    Me._CorrectCase = value
                    Me.NotifyEditedPropertyChanged("CorrectCase")
                End If
            End Set
        End Property
        Public Property ReplaceSpaces() As List(Of String)
            Get
                Return Me._replaceSpaces
            End Get
            Set(ByVal value As List(Of String))
                ' List.Equals compares references, so assigning any other list instance notifies
                ' even with identical contents, while edits inside the current list do not notify;
                ' IsEdited is not set here.
                If Me._replaceSpaces Is Nothing OrElse Not Me._replaceSpaces.Equals(value) Then
                    Me._replaceSpaces = value
                    Me.NotifyPropertyChanged("ReplaceSpaces") 'Note that something in this list has changed
                End If
            End Set
        End Property
        Public Property FieldFormat() As String
            Get
                Return Me._FieldFormat
            End Get
            Set(ByVal value As String)
                ' When the current value is Nothing, the assignment and edit notification happen
                ' even if the new value is also Nothing.
                If Me._FieldFormat Is Nothing OrElse Not Me._FieldFormat.Equals(value) Then
                    Me._FieldFormat = value
                    Me.NotifyEditedPropertyChanged("FieldFormat")
                End If
            End Set
        End Property
        Public Property FieldType As String
            Get
                Return Me._FieldType
            End Get
            Set(value As String)
                If Me._FieldType Is Nothing OrElse Not Me._FieldType.Equals(value) Then
                    Me._FieldType = value
                    Me.NotifyEditedPropertyChanged("FieldType")
                End If
            End Set
        End Property

        Public Property HtmlCellNumber() As Integer?
            Get
                Return Me._HtmlCellNumber
            End Get
            Set(ByVal value As Integer?)
                If Not Me._HtmlCellNumber.Equals(value) Then
                    Me._HtmlCellNumber = value
                    Me.NotifyEditedPropertyChanged("HtmlCellNumber")
                End If
            End Set
        End Property
        Public Property Start() As Integer?
            Get
                Return Me._Start
            End Get
            Set(ByVal value As Integer?)
                If Not Me._Start.Equals(value) Then
                    Me._Start = value
                    Me.NotifyEditedPropertyChanged("Start")
                End If
            End Set
        End Property
        Public Property Length() As Integer?
            Get
                Return Me._Length
            End Get
            Set(ByVal value As Integer?)
                If Not Me._Length.Equals(value) Then
                    Me._Length = value
                    Me.NotifyEditedPropertyChanged("Length")
                End If
            End Set
        End Property
        Public Property LineNumber() As Integer?
            Get
                Return Me._LineNumber
            End Get
            Set(ByVal value As Integer?)
                If Not Me._LineNumber.Equals(value) Then
                    Me._LineNumber = value
                    Me.NotifyEditedPropertyChanged("LineNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Turns markup into plain text with the shared HtmlDocument; text without a closing-tag
        ''' sequence is returned unchanged without parsing.
        ''' </summary>
        Private Function ConvertHtmlToText(html As String) As String

            If InStr(html, "</") = 0 Then Return html
            Me._HtmlDoc.LoadHtml(html)

            Return Me._HtmlDoc.DocumentNode.InnerText

        End Function

        ''' <summary>
        ''' Returns the content of the CellNumber-th &lt;td&gt; cell, counting cells in document
        ''' order through CellCount, which recursion shares. It adds the 1-based offset of the found
        ''' content to _LastStartPosition. Example: for
        ''' "&lt;tr&gt;&lt;td&gt;A&lt;/td&gt;&lt;td&gt;B&lt;/td&gt;&lt;/tr&gt;" and CellNumber 2,
        ''' the first cell counts 1 and has no inner &lt;td. The scan then finds the second cell,
        ''' whose content starts at 19, so the result is "B" and 19 is added. If the cell is not
        ''' found, the result is an empty string.
        ''' </summary>
        Private Function FindCellNumber(source As String, CellNumber As Long, ByRef CellCount As Long) As String

            Dim result As String = ""
            Dim position As Integer = 1
            Dim endPos As Integer = 0

            Do

                position = InStr(position, source, CELL_START, CompareMethod.Text)
                If position <= 0 Then Exit Do

                position += Len(CELL_START)

                ' Skips the rest of the opening tag, including any attributes, to where the cell
                ' content begins.
                position = InStr(position, source, ">", CompareMethod.Text)
                If position = 0 Then Exit Do

                position += Len(">")

                CellCount += 1

                endPos = InStr(position, source, CELL_END, CompareMethod.Text)
                If endPos = 0 Then Exit Do

                If CellCount = CellNumber Then
                    'Found the cell - extract the contents

                    Me._LastStartPosition += position
                    ' Content runs up to the first closing tag after it, so a matched cell that
                    ' contains nested cells is cut at the first inner </td.
                    result = Mid(source, position, endPos - position)
                    Exit Do

                Else
                    'Look inside this cell for more td's

                    Dim tdPos As Integer = InStr(position, source, CELL_START, CompareMethod.Text)

                    ' A <td before this cell's end means nested cells. The search continues
                    ' recursively on the text from that point, with _LastStartPosition offset so
                    ' that positions found inside stay relative to the full source. The outer loop
                    ' then stops whether or not the target was found.
                    If tdPos > 0 And tdPos < endPos Then
                        Me._LastStartPosition += tdPos - 1
                        Dim moreCellPosition As String = FindCellNumber(Mid(source, tdPos), CellNumber, CellCount)
                        If CellCount = CellNumber Then
                            result = moreCellPosition
                        End If
                        Exit Do
                    End If

                End If

            Loop While CellCount < CellNumber

            Return result

        End Function

        Public Property RawPrefix() As String
            Get
                Return Me._RawPrefix
            End Get
            Set(ByVal value As String)
                If Me._RawPrefix Is Nothing OrElse Not Me._RawPrefix.Equals(value) Then
                    Me._RawPrefix = value
                    ' Prefix has no setter of its own and is kept in step with RawPrefix here.
                    Me._Prefix = ProcessTextFieldChars(value)
                    Me.NotifyEditedPropertyChanged("RawPrefix")
                End If
            End Set
        End Property
        Public ReadOnly Property Prefix() As String
            Get
                Return Me._Prefix
            End Get
        End Property
        Public Property RawSuffix() As String
            Get
                Return Me._RawSuffix
            End Get
            Set(ByVal value As String)
                If Me._RawSuffix Is Nothing OrElse Not Me._RawSuffix.Equals(value) Then
                    Me._RawSuffix = value
                    Me._Suffix = ProcessTextFieldChars(value)
                    Me.NotifyEditedPropertyChanged("RawSuffix")
                End If
            End Set
        End Property
        Public ReadOnly Property Suffix() As String
            Get
                Return Me._Suffix
            End Get
        End Property
        Public Property RawPadChar() As String
            Get
                Return Me._RawPadChar
            End Get
            Set(ByVal value As String)
                If Me._RawPadChar Is Nothing OrElse Not Me._RawPadChar.Equals(value) Then
                    Me._RawPadChar = value
                    Me._PadChar = ProcessTextFieldChars(value)
                    Me.NotifyEditedPropertyChanged("RawPadChar")
                End If
            End Set
        End Property
        Public ReadOnly Property PadChar() As String
            Get
                Return Me._PadChar
            End Get
        End Property

        'New version uses a list of replace strings
        ''' <summary>
        ''' Clear the replace with space string.
        ''' </summary>
        Public Sub ClearReplaceWithSpaces()
            Me._replaceSpaces.Clear()
        End Sub

        'New version uses a list of replace strings
        ''' <summary>
        ''' Add an item to the replace with space list.
        ''' </summary>
        ''' <param name="RawReplaceString">Add this item to the string to replace with space</param>
        ''' <returns>Returns zero if the string is invalid (zero length).  Returns the index of the new string on success.</returns>
        Public Function AddToReplaceWithSpaces(ByVal RawReplaceString As String) As Integer
            ' Returns 0 for an empty string without adding it; the first item added also gets
            ' index 0.
            If RawReplaceString = "" Then Return 0
            Me._replaceSpaces.Add(RawReplaceString)
            Return Me._replaceSpaces.Count - 1
        End Function

        ''' <summary>
        ''' Whether the instance has any notable text field settings entered
        ''' </summary>
        Public Function HasSettings() As Boolean

            ' Comparing a string with <= "" is True for both Nothing and empty, so this returns
            ' False only when no position, cell, line, prefix or suffix is set; case, format and
            ' replace settings do not count.
            If Me.Start Is Nothing AndAlso Me.Length Is Nothing AndAlso Me._Prefix <= "" AndAlso Me._Suffix <= "" AndAlso Me.HtmlCellNumber Is Nothing AndAlso Me.LineNumber Is Nothing Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Meaningful only after a GetField call; see _LastStartPosition.
        ''' </summary>
        Public ReadOnly Property LastStartPosition() As Long
            Get
                Return Me._LastStartPosition
            End Get
        End Property
        Public ReadOnly Property LastEndPosition() As Long
            Get
                Return Me._LastEndPosition
            End Get
        End Property

        ''' <summary>Constructor</summary>
        Public Sub New()

            ' Created once and reused by every ConvertHtmlToText call.
            Me._HtmlDoc = New HtmlDocument
            ' Goes through the setter so PadChar is processed too; this also raises the edit
            ' notifications and leaves IsEdited True.
            Me.RawPadChar = " "

        End Sub

        Public Property SupportsHtml As Boolean
            Get
                Return Me._SupportsHtml
            End Get
            Set(ByVal value As Boolean)
                If Not Me._SupportsHtml.Equals(value) Then
                    Me._SupportsHtml = value
                    Me.NotifyEditedPropertyChanged("SupportsHtml")
                End If
            End Set
        End Property
        Public Property AllowMissingSuffix As Boolean
            Get
                Return Me._AllowMissingSuffix
            End Get
            Set(ByVal value As Boolean)
                If Not Me._AllowMissingSuffix.Equals(value) Then
                    Me._AllowMissingSuffix = value
                    Me.NotifyEditedPropertyChanged("AllowMissingSuffix")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Loads all settings from an element. If any read throws, it logs the exception and
        ''' returns False, and settings read before the failure stay applied.
        ''' </summary>
        Public Function ReadFromXElement(el As XElement) As Boolean

            Try

                ' -99 stands for a missing element so that absent positions can be turned back
                ' into Nothing below.
                Me.LineNumber = XmlFn.ReadSettingFromXml(Of Integer)(el, "line", -99)
                Me.Start = XmlFn.ReadSettingFromXml(Of Integer)(el, "start", -99)
                Me.Length = XmlFn.ReadSettingFromXml(Of Integer)(el, "length", -99)
                Me.HtmlCellNumber = XmlFn.ReadSettingFromXml(Of Integer)(el, "htmlCellNumber", -99)
                Me.RawPrefix = XmlFn.ReadSettingFromXml(el, "rawPrefix", "")
                Me.RawSuffix = XmlFn.ReadSettingFromXml(el, "rawSuffix", "")
                Me.CorrectCase = XmlFn.ReadSettingFromXml(Of CorrectCaseEnum)(el, "correctCase", CorrectCaseEnum.None)
                Me.RawPadChar = XmlFn.ReadSettingFromXml(el, "padChar", "")
                Me.FieldFormat = XmlFn.ReadSettingFromXml(el, "fieldFormat", "")
                Me.FieldType = XmlFn.ReadSettingFromXml(el, "fieldType", "")
                ' The list is stored as one string joined with |#|, matching ToXElement.
                Me.ReplaceSpaces = Split(XmlFn.ReadSettingFromXml(el, "replaceSpaces", ""), "|#|").ToList

                ' Comparing a Nothing value with -99 gives Nothing, which If treats as False, so
                ' unset values stay unset.
                If Me.LineNumber = -99 Then Me.LineNumber = Nothing
                If Me.Start = -99 Then Me.Start = Nothing
                If Me.Length = -99 Then Me.Length = Nothing
                If Me.HtmlCellNumber = -99 Then Me.HtmlCellNumber = Nothing

                ' The setters above may have flagged the instance as edited; freshly loaded
                ' settings count as unmodified.
                Me.IsEdited = False

                Return True

            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
                Return False
            End Try

        End Function
        ''' <summary>
        ''' Writes the settings under an element of the given name. Unset numeric positions are
        ''' omitted, and ReadFromXElement's -99 defaults turn them back into Nothing. Prefix and
        ''' suffix are written in their raw form inside CDATA sections.
        ''' </summary>
        Public Function ToXElement([name] As String) As XElement

            Dim node As New XElement(name)

            If Me.HtmlCellNumber IsNot Nothing Then node.Add(XmlFn.ToXElement(Me.HtmlCellNumber.Value, "htmlCellNumber"))
            If Me.LineNumber IsNot Nothing Then node.Add(XmlFn.ToXElement(Me.LineNumber.Value, "line"))
            If Me.Start IsNot Nothing Then node.Add(XmlFn.ToXElement(Me.Start.Value, "start"))
            If Me.Length IsNot Nothing Then node.Add(XmlFn.ToXElement(Me.Length.Value, "length"))

            node.Add(XmlFn.ToXElementCData(Me.RawPrefix, "rawPrefix"))
            node.Add(XmlFn.ToXElementCData(Me.RawSuffix, "rawSuffix"))
            node.Add(XmlFn.ToXElementCData(Me.PadChar, "padChar"))

            node.Add(XmlFn.ToXElement(Me.CorrectCase, "correctCase"))
            node.Add(XmlFn.ToXElement(Me.FieldType, "fieldType"))
            node.Add(XmlFn.ToXElement(Me.FieldFormat, "fieldFormat"))
            node.Add(XmlFn.ToXElement(Me.RawPadChar, "padChar"))
            node.Add(XmlFn.ToXElement(Join(Me.ReplaceSpaces.ToArray, "|#|"), "replaceSpaces"))

            Return node

        End Function
        ''' <summary>
        ''' Extracts the field from source and returns Default when source is empty or any locating
        ''' step fails. The steps run in a fixed order, each narrowing source, so Start counts from
        ''' the chosen line and the prefix is searched from Start. At least one of cell, line, Start
        ''' or prefix must be set; Length and Suffix only trim what those produced, and with none
        ''' set Default is returned. Example: source "Name: Bob;" with prefix "Name: " and suffix
        ''' ";" gives "Bob", LastStartPosition 7 and LastEndPosition 10.
        ''' </summary>
        Public Function GetField(source As String, [Default] As String) As String

            Dim result As String = ""

            'Zero last start and end positions
            Me._LastStartPosition = 0
            Me._LastEndPosition = 0

            'If no string to process, exit
            If source = "" Then Return [Default]

            'Set the default value
            result = [Default]

            Dim resultOK As Boolean = False
            Dim tmp As String, position As Integer, lineC As Integer

            'If there is an html cell, locate it
            If Me.HtmlCellNumber > 0 Then
                ' Passing the literal 0 ByRef hands FindCellNumber a temporary, so the cell count
                ' starts fresh on each call.
                tmp = FindCellNumber(source, HtmlCellNumber, 0)
                ' A missing cell also discards any offset FindCellNumber added before failing.
                If tmp = "" Then
                    Me._LastStartPosition = 0
                    Return result
                End If
                source = tmp
                resultOK = True
            End If

            'If there is a line number, locate it
            If Me.LineNumber > 0 Then
                ' Lines are counted by LF characters, so with CRLF text the CR stays at the end of
                ' the previous line. Example: "a" LF "bb" LF "cc" with LineNumber 3 finds LFs at 2
                ' and 5, which leaves position 6 and the text "cc".
                lineC = 1
                position = 1
                Do Until lineC >= Me.LineNumber

                    position = InStr(position, source, vbLf, CompareMethod.Binary)
                    If position = 0 Then
                        Me._LastStartPosition = 0
                        Return result
                    End If
                    lineC += 1

                    position += 1

                Loop
                ' Everything from the start of the line to the end of source is kept; later steps
                ' such as Suffix or Length cut it down.
                tmp = Mid(source, position)
                If tmp = "" Then Return result
                source = tmp
                resultOK = True
                ' Max(...,1) makes the offset 1-based when no cell was found; otherwise the line's
                ' offset is added to the cell's position.
                Me._LastStartPosition = System.Math.Max(Me._LastStartPosition, 1) + position - 1
            End If

            Dim tmpInt As Integer

            'If a start is provided, use it
            If Me.Start > 0 Then
                ' Start is relative to the text left by the cell and line steps; the position is
                ' updated before checking whether anything remains.
                Me._LastStartPosition = System.Math.Max(Me._LastStartPosition, 1) + Me.Start.Value - 1
                tmp = Mid(source, Me.Start)
                If tmp = "" Then Return result
                source = tmp
                resultOK = True
            End If

            'If there is a prefix, find it
            If Me._Prefix > "" Then
                tmp = Me._Prefix
                ' The prefix search ignores case, as do the suffix and cell searches.
                position = InStr(1, source, tmp, CompareMethod.Text)
                If position = 0 Then Return result

                position += Len(tmp)
                tmp = Mid(source, position)
                If tmp = "" Then Return result

                ' Points at the first character after the prefix.
                Me._LastStartPosition = System.Math.Max(Me._LastStartPosition, 1) + position - 1
                source = tmp
                resultOK = True
            End If

            ' resultOK is True only if a cell, line, Start or prefix step narrowed the text.
            If resultOK Then

                'If there is a length, find it
                If Me.Length > 0 Then
                    ' Length cuts before the suffix is searched, so a suffix lying beyond Length
                    ' characters is not found.
                    tmp = Left(source, Me.Length)
                    If tmp = "" Then Return result
                    source = tmp
                End If

                If Me._Suffix > "" Then
                    If Me._Suffix > "" Then tmp = Me._Suffix
                    tmpInt = InStr(1, source, tmp, CompareMethod.Text)
                    If tmpInt = 0 Then
                        ' With AllowMissingSuffix the field runs to the end of the remaining text
                        ' instead of failing.
                        If Me._AllowMissingSuffix = True Then tmpInt = Len(source) + 1
                        If tmpInt = 0 Then Return result
                    End If
                    ' A suffix at the very start gives an empty field, which returns Default.
                    tmp = Left(source, tmpInt - 1)
                    If tmp = "" Then Return result

                    source = tmp

                End If

                ' The end position is exclusive and measured on the raw text, before the
                ' replacements, HTML stripping and casing below change its length.
                Me._LastEndPosition = Me._LastStartPosition + Len(source)

                If Me._replaceSpaces.Count > 0 Then

                    For Each rawr As String In Me._replaceSpaces
                        ' Each raw entry is processed again on every call.
                        Dim r As String = ProcessTextFieldChars(rawr)
                        source = Replace(source, r, " ")
                    Next

                End If

                ' HTML is stripped after space replacement, so replace strings can match markup.
                If Me._SupportsHtml = False Then source = Me.ConvertHtmlToText(source)

                ' Casing runs last, on the text left after HTML stripping.
                Select Case Me.CorrectCase

                    Case CorrectCaseEnum.LowerCase

                        source = source.ToLower

                    Case CorrectCaseEnum.UpperCase

                        source = source.ToUpper

                    Case CorrectCaseEnum.UpperLowerCase

                        source = StrConv(source, VbStrConv.ProperCase) 'ProperCase

                End Select

                result = source

            End If

            Return result

        End Function
        ''' <summary>
        ''' Writes FieldData into DestinationString, treated as CRLF-separated lines, at the
        ''' configured line and column, and returns True. When HtmlCellNumber is above zero, nothing
        ''' is written and False is returned. Formatting, casing and space replacement are applied
        ''' before the value is placed.
        ''' </summary>
        Public Function SetField(ByRef DestinationString As String, FieldData As Object) As Boolean

            Dim fieldString As String

            ' Nothing writes an empty value, which still goes through the Length, prefix and
            ' suffix handling below.
            If FieldData Is Nothing Then
                fieldString = ""
            Else
                ' The value is first converted to a string as it is; the formats below replace
                ' that only when FieldType and FieldFormat both apply.
                fieldString = FieldData

                ' FieldType is matched case-insensitively, and Nothing counts as empty, so unknown
                ' or missing types keep the plain conversion.
                Select Case If(FieldType, "").ToLower
                    Case "time"
                        If Me.FieldFormat > "" Then
                            fieldString = Format(FieldData, Me.FieldFormat)
                        End If
                    Case "date", "sdate"
                        ' Date types are formatted only when the value is recognised as a date;
                        ' otherwise the plain string stays.
                        If IsDate(FieldData) Then
                            If Me.FieldFormat > "" Then
                                fieldString = Format(CDate(FieldData), Me.FieldFormat)
                            End If
                        End If
                    Case "datetime"
                        If Me.FieldFormat > "" Then
                            fieldString = Format(FieldData, Me.FieldFormat)
                        End If
                    Case "number"
                        If Me.FieldFormat > "" Then
                            fieldString = Format(FieldData, Me.FieldFormat)
                        End If
                End Select

                On Error GoTo 0

            End If

            ' Unlike in GetField, casing comes before space replacement here.
            Select Case Me.CorrectCase

                Case CorrectCaseEnum.LowerCase

                    fieldString = fieldString.ToLower

                Case CorrectCaseEnum.UpperCase

                    fieldString = fieldString.ToUpper

                Case CorrectCaseEnum.UpperLowerCase

                    fieldString = StrConv(fieldString, VbStrConv.ProperCase) 'ProperCase

            End Select

            If Me._replaceSpaces.Count > 0 Then

                For Each rawr As String In Me._replaceSpaces
                    fieldString = Replace(fieldString, ProcessTextFieldChars(rawr), " ")
                Next

            End If

            ' Values are placed only by line and column; HTML cell targets are skipped.
            If Me.HtmlCellNumber.GetValueOrDefault() <= 0 Then

                Dim dData() As String
                Dim l As Integer
                Dim startPos As Long
                ' Lines are split on CRLF here, while GetField counts LF only.
                If DestinationString > "" Then
                    dData = Split(DestinationString, vbNewLine)
                Else
                    ' An empty destination starts as one line whose element is Nothing, which Len
                    ' treats as length 0.
                    ReDim dData(0)
                End If

                ' Without a LineNumber the first line is used, since l stays 0.
                If Me.LineNumber > 0 Then
                    l = Me.LineNumber - 1
                End If
                ' Lines added up to the target are Nothing, which Len and Join treat as empty.
                If l > UBound(dData) Then
                    ReDim Preserve dData(l)
                End If

                ' Without Start the field is appended at the end of the target line; for example,
                ' line "AB" gives startPos 3.
                If Me.Start > 0 Then
                    startPos = Me.Start
                Else
                    startPos = Len(dData(l)) + 1
                End If
                If startPos <= 0 Then startPos = 1

                If Me.Length > 0 Then
                    ' Length is applied to the value before prefix and suffix are added, so the
                    ' written width is Length plus their lengths.
                    fieldString = MakeLength(fieldString, Me.Length, CChar(Me._PadChar))
                End If

                If Me._Prefix > "" Then fieldString = Me._Prefix & fieldString
                If Me._Suffix > "" Then fieldString &= Me._Suffix

                ' Mid assignment cannot lengthen a string, so a short line is first passed to
                ' MakeLength with the width needed. Example: line "AB", startPos 5 and field "XY"
                ' need 4 + 2 = 6 characters, so the line is brought to 6 before XY goes into
                ' columns 5 and 6.
                If Len(dData(l)) < startPos - 1 + Len(fieldString) Then
                    dData(l) = MakeLength(dData(l), startPos - 1 + Len(fieldString), CChar(Me._PadChar))
                End If

                ' Overwrites characters in place rather than inserting, so whatever already sits
                ' in those columns is replaced.
                If fieldString > "" Then Mid(dData(l), startPos) = fieldString

                ' The other lines are rejoined unchanged.
                DestinationString = Join(dData, vbNewLine)
                SetField = True
            End If

        End Function

    End Class
End Namespace
