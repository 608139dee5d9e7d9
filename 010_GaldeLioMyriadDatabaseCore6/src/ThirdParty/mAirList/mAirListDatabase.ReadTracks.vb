' Reads media items from an mAirList SQLite database into a list of mAirListTrack objects, which
' it stores in the class's _Tracks field. A single query joins each item with its hour
' restrictions and its icon, and folds the item's attribute rows into a JSON array. When importing
' all tracks, the query can be limited to an idx range. Each row's type either sets the Myriad
' item and content types or skips the row, and the row's other columns, hours string and
' attributes are then copied onto the track. A row that throws is passed to ReportError and
' skipped, so the rest of the rows are still read.
Imports System.Data.SQLite

Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports Newtonsoft.Json
Imports System.IO

Namespace ThirdParty.mAirList

  Partial Public Class mAirListDatabase

    Public Async Function ReadTracksAsync() As Task
      Dim D = EM(1256, "ReadTracksAsync")

      ' The list is only created when the first track is added, which lets the end of the method
      ' tell "no tracks kept" apart from an empty list.
      Dim _Tracks As New Lazy(Of List(Of mAirListTrack))(Function() New List(Of mAirListTrack))

      Using SQLConnection = New SQLiteConnection(ConnectionString)

        Await SQLConnection.OpenAsync()

        Dim sql As String

        Dim TotalTracks As Integer

        sql = "SELECT COUNT([idx]) FROM [items]"

        Using SQLCount = New SQLiteCommand(sql, SQLConnection)

          TotalTracks = CInt(Await SQLCount.ExecuteScalarAsync())

        End Using

        Using SQLCommand As New SQLiteCommand

          Dim HaveWhere As Boolean

          SQLCommand.Connection = SQLConnection

          ' The subquery turns an item's attribute rows into JSON such as
          ' [{"Key":"Season","Value":"3"}], which matches the shape of the KeyValuePair list
          ' deserialized below. An item with no attributes yields "[]".
          sql = "SELECT [items].*," &
            "[item_restrictions].hours, [item_icons].[filename] AS [icon], " & ControlChars.CrLf &
            "(" & ControlChars.CrLf &
            "SELECT json_group_array(json_object('Key', c.name, 'Value', c.value)" & ControlChars.CrLf &
            ")" & ControlChars.CrLf &
            "FROM item_attributes c" & ControlChars.CrLf &
            "WHERE c.item = items.idx" & ControlChars.CrLf &
            ")" & ControlChars.CrLf &
            "AS Attributes" & ControlChars.CrLf &
            "FROM [items] " & ControlChars.CrLf &
            "LEFT JOIN [item_restrictions] ON [item_restrictions].[item] = [items].[idx] " & ControlChars.CrLf &
            "LEFT JOIN [item_icons] ON [item_icons].[item] = [items].[idx] "

          ' The idx range applies only in AllTracks mode; other modes read every item. For
          ' example, a start of 100 and an end of 200 produce "WHERE idx >= @StartId AND idx <=
          ' @EndId", while a start of 1 and an end equal to MaxMediaId add no WHERE clause.
          If _ImportMode = ImportModes.AllTracks Then

            If _StartMediaId > 1 Then

              sql &= " WHERE [items].[idx] >= @StartId"

              HaveWhere = True

              SQLCommand.Parameters.AddWithValue("@StartId", _StartMediaId)

            End If

            If _EndMediaId < _MyriadDatabase.MaxMediaId Then

              If HaveWhere = True Then

                sql &= " AND [items].[idx] <= @EndId"

              Else

                sql &= " WHERE [items].[idx] <= @EndId"

              End If

              SQLCommand.Parameters.AddWithValue("@EndId", _EndMediaId)

            End If

          End If

          ' ORDER BY has to come after any WHERE clause, so it is appended last.
          sql &= " ORDER BY [idx]"

          SQLCommand.CommandText = sql


          Using SQLReader As SQLiteDataReader = SQLCommand.ExecuteReader

            Dim MediaType As String

            While Await SQLReader.ReadAsync()

              Try

                'read the n'th row
                MediaType = SafeItem(SQLReader, "type", "")

                Dim Track As New mAirListTrack

                ' These are the defaults: types whose Case bodies are empty, such as Voice Track
                ' or Jingle, are imported as audio Show items.
                Track.MyriadContentType = MediaContentTypesEnum.Audio
                Track.MyriadItemType = MediaItemTypes.Show

                Select Case MediaType
                  Case "Music"
                    Track.MyriadItemType = MediaItemTypes.Music

                  Case "Voice Track"

                  Case "News"
                    Track.MyriadItemType = MediaItemTypes.NewsItem

                  Case "Weather", "Traffic"
                    ' Continue While leaves the loop iteration before the track is added, so that
                    ' row is not imported.
                    Continue While

                  Case "Advertising"
                    Track.MyriadItemType = MediaItemTypes.ComditialSegmentElement

                  Case "Package", "Show"
                    'In Myriad, a package ussually contains a ComditialSegmentElement
                    Continue While

                  Case "Jingle"

                  Case "Sound"

                  Case "Trailer"

                  Case "Promo"

                  Case "Sponsorship"

                  Case "Sweeper"

                  Case "Drop"

                  Case "StationID"

                  Case "Bed"

                  Case "Instrumental"

                  Case "Stream"
                    Track.MyriadContentType = MediaContentTypesEnum.Stream

                  Case "Container", "Playlist"
                    Continue While

                  Case "Command"
                    Track.MyriadItemType = MediaItemTypes.LiveSegmentElement
                    Track.MyriadContentType = MediaContentTypesEnum.Command

                  Case "Cartwall Page"
                    Continue While

                  Case "Break", "Dummy", "Silence", "Error", "Other", "Custom 1", "custom 2", "Custom 3"
                    'Brodica breaks record don’t merrit an element in my playout
                    Continue While

                  ' Any type not listed above is skipped.
                  Case Else
                    Continue While

                End Select

                ' Keeps the raw mAirList type string alongside the mapped Myriad types.
                Track.Type = MediaType

                Track.Idx = SafeItem(SQLReader, "idx", 0)
                Track.ExternalId = SafeItem(SQLReader, "externalId", Nothing)
                Track.Title = SafeItem(SQLReader, "title", "<Untitled>")
                Track.Artist = SafeItem(SQLReader, "artist", Nothing)

                Track.Duration = SafeItem(SQLReader, "duration", 0.0)

                Track.TotalDuration = SafeItem(SQLReader, "totalDuration", 0.0F)

                Track.FadeDuration = SafeItem(SQLReader, "fadeDuration", 0.0F) 'This element is somehow to be intergrated in the next event

                Track.Amplification = SafeItem(SQLReader, "amplification", 0.0)
                Track.Pitch = SafeItem(SQLReader, "pitch", 0.0)
                Track.Tempo = SafeItem(SQLReader, "tempo", 0.0)
                Track.Comment = SafeItem(SQLReader, "comment", Nothing)
                Track.EndType = SafeItem(SQLReader, "endType", Nothing)
                Track.Color = SafeItem(SQLReader, "color", "")
                Track.Storage = SafeItem(SQLReader, "storage", 0)
                Track.Filename = SafeItem(SQLReader, "filename", Nothing)

                Track.LevelPeak = SafeItem(SQLReader, "level_peak", 0.0)
                Track.LevelTruePeak = SafeItem(SQLReader, "level_truepeak", 0.0)
                Track.LevelLoudness = SafeItem(SQLReader, "level_loudness", 0.0)

                Track.Options = SafeItem(SQLReader, "options", Nothing)

                Track.XmlType = SafeItem(SQLReader, "xmlType", 0.0)
                Track.XmlData = SafeItem(SQLReader, "xmlData", 0.0)

                'Load the allowed hours
                Dim AllowedHrs As String = SafeItem(SQLReader, "hours", Nothing)
                ' The hours string holds one character per hour of the week, 24 * 7 = 168 bits,
                ' and any character other than "0" marks that hour as allowed. For example,
                ' "1100…" sets bits 0 and 1 and clears the rest. A character past position 167
                ' makes Set throw; that error goes to AppendException and the earlier bits are
                ' kept.
                If String.IsNullOrWhiteSpace(AllowedHrs) = False Then

                  Track.HourRestrictions = New BitArray(24 * 7, False)
                  For i = 0 To AllowedHrs.Length - 1
                    Try
                      Track.HourRestrictions.Set(i, AllowedHrs(i) <> "0")
                    Catch ex As Exception
                      AppendException(ex)
                    End Try
                  Next

                End If

                Dim Attrs = SafeItem(SQLReader, "attributes", Nothing)
                If String.IsNullOrWhiteSpace(Attrs) = False Then
                  Track.Attributes = JsonConvert.DeserializeObject(Of List(Of KeyValuePair(Of String, String)))(Attrs)
                End If

                ' Prefixes Season values, so a value of "3" becomes "Season 3" with the key left
                ' unchanged. KeyValuePair cannot be changed in place, so the whole entry is
                ' replaced.
                For i = 0 To Track.Attributes.Count - 1

                  Dim kv = Track.Attributes(i)

                  If String.Equals(kv.Key, "Season", StringComparison.InvariantCultureIgnoreCase) = True Then
                    Dim v As String = "Season " & kv.Value
                    Track.Attributes(i) = New KeyValuePair(Of String, String)(kv.Key, v)
                  End If

                Next

                Track.IconPath = SafeItem(SQLReader, "icon", Nothing)

                _Tracks.Value.Add(Track)

              Catch ex As Exception
                ' Only this row is lost; the While loop moves on to the next row.
                ReportError(My.Resources.DatabaseResources.ReadingATrackFromMAirListText, ex, True, False)

              End Try
            End While
          End Using
        End Using
      End Using

      ' If no row produced a track, _Tracks is set to Nothing rather than to an empty list, so
      ' callers must check for Nothing.
      If _Tracks.IsValueCreated = True Then
        Me._Tracks = _Tracks.Value
      Else
        Me._Tracks = Nothing

      End If

    End Function


  End Class


End Namespace
