Imports GaldeLio.MyriadMediaEngineCore6

Namespace Commands

    ''' <summary>
    ''' Runs command items' scripts. Each processor registers its commands, examples and language keywords
    ''' in the catalogue that the command editors list.
    ''' </summary>
    Public MustInherit Class ProcessorBase

        Public Enum CommandSourceEnum
            Unknown = 0
            QAE = 1
            Hardware = 2
            User = 3
            External = 4
        End Enum

        Private Shared ReadOnly _CatalogueLock As New Object
        Private Shared ReadOnly _Commands As New List(Of CommandDetailsStructure)
        Private Shared ReadOnly _Examples As New List(Of CommandExampleStructure)
        Private Shared ReadOnly _LanguageStrings As New List(Of CommandLanguageStructure)

        Protected Shared Sub RegisterCommand(details As CommandDetailsStructure)
            SyncLock _CatalogueLock
                If Not _Commands.Any(Function(c) c.Area = details.Area AndAlso String.Equals(c.Verb, details.Verb, StringComparison.OrdinalIgnoreCase)) Then _Commands.Add(details)
            End SyncLock
        End Sub

        Protected Shared Sub RegisterExample(example As CommandExampleStructure)
            SyncLock _CatalogueLock
                _Examples.Add(example)
            End SyncLock
        End Sub

        Protected Shared Sub RegisterLanguageString(languageString As CommandLanguageStructure)
            SyncLock _CatalogueLock
                _LanguageStrings.Add(languageString)
            End SyncLock
        End Sub

        Public Shared Function GetAllCommands() As List(Of CommandDetailsStructure)
            SyncLock _CatalogueLock
                Return _Commands.ToList
            End SyncLock
        End Function

        Public Shared Function GetAllCommandExamples() As List(Of CommandExampleStructure)
            SyncLock _CatalogueLock
                Return _Examples.ToList
            End SyncLock
        End Function

        Public Shared Function GetAllCommandLanguageStrings() As List(Of CommandLanguageStructure)
            SyncLock _CatalogueLock
                Return _LanguageStrings.ToList
            End SyncLock
        End Function

        ''' <summary>
        ''' Runs the command text of a command media item; Nothing when there is nothing to run.
        ''' </summary>
        Public Function PerformMediaItemCommand(mediaItem As MediaItem, source As CommandSourceEnum, reference As Integer) As ExecutionerBase
            If mediaItem Is Nothing OrElse String.IsNullOrWhiteSpace(mediaItem.CommandText) Then Return Nothing
            Return PerformCommand(mediaItem.CommandText, source, reference)
        End Function

        Public MustOverride Function PerformCommand(commandText As String, source As CommandSourceEnum, reference As Integer) As ExecutionerBase

    End Class

End Namespace
