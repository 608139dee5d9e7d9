' Holds the settings for an external media editor program and lets a WPF view edit, find and store
' them. Values come in through data-contract serialization or through SetXml, and go out through
' GetXML or the same contract, so the XML element names used by SetXml and GetXML must stay in
' step. Three commands bound by the view fill EditorFilename and TemporaryFilesPath: an automatic
' search through FindAudioEditor, a file dialog, and a folder dialog whose owner window arrives as
' the command parameter. Within this class only the two string properties raise PropertyChanged,
' and only when their value actually changes.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Windows
Imports System.Xml.Linq
Imports System.Xml.XPath

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports Microsoft.Win32
Imports Prism.Commands

''' <summary>
''' Because every member sets EmitDefaultValue False, a data-contract serializer leaves out any
''' member holding its type's default, such as False or Nothing. An empty string is not the String
''' default, so it is still written.
''' </summary>
<DataContract()> Public Class MediaEditorSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' It is Protected Friend, so derived classes and code in the same assembly can raise
    ''' notifications. The property name is passed as text, so renaming a property also means
    ''' updating its string.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _IsEnabled As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsEnabled() As Boolean
        Get
            Return Me._IsEnabled
        End Get
        Set(ByVal value As Boolean)
            Me._IsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The field starts at Normal. The DefaultValue attribute only describes that default to
    ''' designers and serializers that read it; it does not set the field.
    ''' </summary>
    Private _PriorityClass As ProcessPriorityEnum = ProcessPriorityEnum.Normal
    <DataMember(EmitDefaultValue:=False)>
    <DefaultValue(ProcessPriorityEnum.Normal)>
    Public Property PriorityClass() As ProcessPriorityEnum
        Get
            Return Me._PriorityClass
        End Get
        Set(ByVal value As ProcessPriorityEnum)
            Me._PriorityClass = value
        End Set
    End Property

    Private _EditorFilename As String = ""
    <DataMember(EmitDefaultValue:=False)>
    Public Property EditorFilename As String
        Get
            Return Me._EditorFilename
        End Get
        Set(ByVal value As String)
            ' The Nothing check keeps Equals from being called on a null field. Assigning the same
            ' text again raises no PropertyChanged, so bindings refresh only on a real change.
            If Me._EditorFilename Is Nothing OrElse Not Me._EditorFilename.Equals(value) Then
                Me._EditorFilename = value
                Me.NotifyPropertyChanged("EditorFilename")
            End If
        End Set
    End Property


    Private _UseTemporaryFilesPath As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property UseTemporaryFilesPath() As Boolean
        Get
            Return Me._UseTemporaryFilesPath
        End Get
        Set(ByVal value As Boolean)
            Me._UseTemporaryFilesPath = value
        End Set
    End Property

    Private _TemporaryFilesPath As String = ""
    <DataMember(EmitDefaultValue:=False)>
    Public Property TemporaryFilesPath() As String
        Get
            Return Me._TemporaryFilesPath
        End Get
        Set(ByVal value As String)
            If Me._TemporaryFilesPath Is Nothing OrElse Not Me._TemporaryFilesPath.Equals(value) Then
                Me._TemporaryFilesPath = value
                Me.NotifyPropertyChanged("TemporaryFilesPath")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The initialiser runs for each object, so each instance gets its own command bound to its own
    ''' SearchMediaEditor.
    ''' </summary>
    Private _SearchMediaEditorCommand As New DelegateCommand(AddressOf SearchMediaEditor)
    Public ReadOnly Property SearchMediaEditorCommand() As DelegateCommand
        Get
            Return Me._SearchMediaEditorCommand
        End Get
    End Property


    Private Sub SearchMediaEditor()
        ' A non-empty result goes through the property setter, so the view is notified. An empty
        ' result leaves the current path as it is and only warns the user.
        Dim editor As String = MediaEditorSettings.FindAudioEditor()
        If editor > "" Then
            EditorFilename = editor
        Else
            MessageBox.Show(My.Resources.DatabaseResources.SuitableAudioEditorCouldNotBeFoundAutomaticallyText, My.Resources.DatabaseResources.SearchForAudioEditorText, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' static method to search for a suitable audio editor.
    ''' </summary>
    ''' <returns>the full filepath to an audio editor found on the computer, or empty if none are found</returns>
    Public Shared Function FindAudioEditor() As String
        ' res stays empty until a probe succeeds, and every later block checks it first, so the
        ' first match in this order wins: the two fixed Program Files (x86) paths, then the
        ' registry ApplicationPath value, then the three MAINDIR folders. For example, if both
        ' fixed-path executables exist, the first one is returned.
        Dim t As String = ""
        Dim res As String = ""
        ' This Indent pairs with the Dedent in the closing log call, so a return added between
        ' them would leave the debug log indented.
        ___BRDebug.Append("Start FindAudioEditor", DebugIDs.DBG1_Parameter, DebugIndent.Indent)
        If res = "" Then
            t = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "Hindenburg Systems", "Hindenburg", "Hindenburg.exe")
            If File.Exists(t) Then
                res = t
            End If
        End If
        If res = "" Then
            t = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "NCH Software", "WavePad", "wavepad.exe")
            If File.Exists(t) Then
                res = t
            End If
        End If
        If res = "" Then
            ' This registry value is used as a full executable path, while the later ones hold a
            ' folder that needs the file name appended. File.Exists is false for an empty value,
            ' so no blank check is needed here.
            t = Trim(BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "Software\Adobe\Audition\3.0", "ApplicationPath", ""))
            If File.Exists(t) Then
                res = t
            End If
        End If


        ' look for the Syntrillium program 
        '(stored in the Windows registry so the install can be on any drive)
        If res = "" Then
            t = Trim(BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "Software\Syntrillium\CEPro", "MAINDIR", ""))
            ' A blank value is skipped before the file name is appended; otherwise the test would
            ' become a root-relative path such as \COOLPRO.EXE.
            If Trim(t) > "" Then
                t &= "\COOLPRO.EXE"
                If File.Exists(t) Then
                    res = t
                End If
            End If
        End If

        If res = "" Then
            t = Trim(BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "Software\Syntrillium\CE2000", "MAINDIR", ""))
            If Trim(t) > "" Then
                t &= "\COOL2000.EXE"
                If File.Exists(t) Then
                    res = t
                End If
            End If
        End If

        If res = "" Then
            ' Unlike the two probes above, MAINDIR is part of the key path here and the value name
            ' passed is empty.
            t = Trim(BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "Software\Syntrillium\CE96\MAINDIR", "", ""))
            If Trim(t) > "" Then
                t &= "\COOL96.EXE"
                If File.Exists(t) Then
                    res = t
                End If
            End If
        End If
        ___BRDebug.Append("Finish FindAudioEditor - " & t, DebugIDs.DBG1_Parameter, DebugIndent.Dedent)

        ' return a default value if not found
        Return res
    End Function

    Private _SelectMediaEditorCommand As New DelegateCommand(AddressOf SelectMediaEditor)
    Public ReadOnly Property SelectMediaEditorCommand() As DelegateCommand
        Get
            Return Me._SelectMediaEditorCommand
        End Get
    End Property


    ' ReSharper disable once InconsistentNaming
    Private Sub SelectMediaEditor()

        ' use a file dialog to select the executable

        Try
            ' Any failure while building or showing the dialog is reported by the catch below
            ' instead of reaching the command caller.
            Dim dlg As New OpenFileDialog()
            With dlg
                .FileName = Me.EditorFilename
                ' Default file name
                If .FileName > "" Then
                    .InitialDirectory = Path.GetFullPath(.FileName)
                Else
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
                End If
                ' Default file directory
                .DefaultExt = ".exe"
                ' Default file extension
                .Filter = "Executable files (.exe)|*.exe"
                ' Filter files by extension
                If .ShowDialog() Then
                    ' Open document
                    Dim filename As String = dlg.FileName
                    Me.EditorFilename = filename
                End If
            End With
        Catch ex As Exception
            ___BRDebug.ReportError("opening the Windows file selector to choose the Media Editor application", ex, False, False)
        End Try

    End Sub

    ''' <summary>
    ''' The command is generic over Window so the view can pass its own window as CommandParameter,
    ''' and that window then owns the folder dialog.
    ''' </summary>
    Private _SelectSmoothEditTempFolderCommand As New DelegateCommand(Of Window)(AddressOf SelectSmoothEditTempFolder)
    Public ReadOnly Property SelectSmoothEditTempFolderCommand() As DelegateCommand(Of Window)
        Get
            Return Me._SelectSmoothEditTempFolderCommand
        End Get
    End Property

    ' ReSharper disable once InconsistentNaming
    Private Sub SelectSmoothEditTempFolder(parentWindow As System.Windows.Window)

        ' show the Browse for Folder dialog
        Dim resFolderName As String = BrowseForFolder.ShowDialog(parentWindow, "Select temporary files location", Me.TemporaryFilesPath)
        ' An empty result keeps the existing folder.
        If resFolderName > "" Then
            Me.TemporaryFilesPath = resFolderName
        End If

    End Sub


    ''' <summary>
    ''' When editorX is Nothing, the method returns False without touching any property; otherwise
    ''' it returns True. Each child element is found by a relative XPath under editorX, with the
    ''' property's current value passed as the fallback. Values are assigned through the setters, so
    ''' the two string properties notify only if they change.
    ''' </summary>
    Public Function SetXml(editorX As XElement) As Boolean
        If editorX Is Nothing Then
            Return False
        End If

        Me.IsEnabled = XmlFn.ReadSettingFromXml(Of Boolean)(editorX, "./isEnabled", Me.IsEnabled)

        Me.EditorFilename = XmlFn.ReadSettingFromXml(editorX, "./editorFilename", Me.EditorFilename)
        Me.PriorityClass = XmlFn.ReadSettingFromXml(Of ProcessPriorityEnum)(editorX, "./priorityClass", Me.PriorityClass)
        Me.UseTemporaryFilesPath = XmlFn.ReadSettingFromXml(Of Boolean)(editorX, "./useTemporaryFilesPath", Me.UseTemporaryFilesPath)
        Me.TemporaryFilesPath = XmlFn.ReadSettingFromXml(editorX, "./temporaryFilesPath", Me.TemporaryFilesPath)
        Return True

    End Function


    ''' <summary>
    ''' Builds a new mediaEditor element on every read. The Booleans and the enum are always
    ''' written. The two paths are left out when they are null, empty or whitespace, because
    ''' XContainer.Add ignores a Nothing argument. For example, a TemporaryFilesPath of two spaces
    ''' produces no temporaryFilesPath child, so a later SetXml passes the target's own current
    ''' value as the fallback for that setting.
    ''' </summary>
    Public ReadOnly Property GetXML() As XElement
        Get
            Dim accountsX As New XElement(XName.Get("mediaEditor"))

            accountsX.Add(New XElement(XName.Get("isEnabled"), Me.IsEnabled))

            accountsX.Add(New XElement(XName.Get("priorityClass"), Me.PriorityClass))

            accountsX.Add(If(String.IsNullOrWhiteSpace(Me.EditorFilename), Nothing, New XElement(XName.Get("editorFilename"), Me.EditorFilename)))

            accountsX.Add(New XElement(XName.Get("useTemporaryFilesPath"), Me.UseTemporaryFilesPath))

            accountsX.Add(If(String.IsNullOrWhiteSpace(Me.TemporaryFilesPath), Nothing, New XElement(XName.Get("temporaryFilesPath"), Me.TemporaryFilesPath)))

            Return accountsX
        End Get
    End Property


End Class
