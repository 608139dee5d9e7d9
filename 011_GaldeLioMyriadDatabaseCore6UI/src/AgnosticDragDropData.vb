Imports GongSolutions.Wpf.DragDrop
Imports System.Windows

Public Class AgnosticDragDropData
    Public Data As Object
    Public Effects As DragDropEffects
    Public NotHandled As Boolean  ' We can't actully set this in telerik world but we can read it, I can't find an equivailent so we will just have to cope or find a better solution later
    Public TargetItem As Object
    Public VisualTargetItem As UIElement
    Public InsertPosition As RelativeInsertPosition  ' We don't actually need this for telerik world as we perform our logic in the Code Behind
    Public KeyStates As DragDropKeyStates
    Public DropTargetAdorner As Type ' This is for gongsolutions
    ''' <summary>
    ''' Returns Nothing when Data is Nothing or any other type.
    ''' </summary>
    Public Function GetDataAsDataObject() As DataObject
        If TypeOf Data Is DataObject Then
            Return CType(Data, DataObject)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' DropTargetAdorner is not read in and stays Nothing until a handler sets it.
    ''' </summary>
    Public Sub New(from As IDropInfo) ' Copy from Agnositc Like Object
        Data = from.Data
        Effects = from.Effects
        NotHandled = from.NotHandled
        VisualTargetItem = from.VisualTargetItem
        TargetItem = from.TargetItem
        InsertPosition = from.InsertPosition
        KeyStates = from.KeyStates
    End Sub
    ''' <summary>
    ''' Only these three fields go back, so changes to Data, TargetItem or InsertPosition are lost.
    ''' </summary>
    Public Sub SetIntoIDropInfo(into As IDropInfo) ' Write Back to Agnositc Like Object
        into.Effects = Effects
        into.NotHandled = NotHandled
        into.DropTargetAdorner = DropTargetAdorner
    End Sub
    ''' <summary>
    ''' NotHandled stays False here, so SetIntoDragEventArgs marks e handled unless a handler sets
    ''' it.
    ''' </summary>
    Public Sub New(visualTarget As UIElement, details As DropIndicationDetails, e As Telerik.Windows.DragDrop.DragEventArgs) ' This Constructer works on Telerik 
        Data = details.CurrentDraggedItem
        ' The Telerik arguments are not read for effects, so every effect is offered until a
        ' handler narrows it.
        Effects = DragDropEffects.All
        VisualTargetItem = visualTarget
        TargetItem = details.CurrentDraggedOverItem

        Select Case details.CurrentDropPosition ' Telerik Position to Gong Position
            Case Telerik.Windows.Controls.DropPosition.After
                InsertPosition = RelativeInsertPosition.AfterTargetItem
            Case Telerik.Windows.Controls.DropPosition.Before
                InsertPosition = RelativeInsertPosition.BeforeTargetItem
            Case Telerik.Windows.Controls.DropPosition.Mid
                InsertPosition = RelativeInsertPosition.TargetItemCenter
            Case Telerik.Windows.Controls.DropPosition.None
                InsertPosition = RelativeInsertPosition.None
        End Select

        ' Nothing gives zero, meaning no keys or buttons.
        Dim states As DragDropKeyStates = Nothing

        ' Keys and buttons come from the live keyboard and mouse state, not from e, so they
        ' reflect the moment this constructor runs.
        If (Input.Keyboard.IsKeyDown(Input.Key.LeftCtrl)) OrElse (Input.Keyboard.IsKeyDown(Input.Key.RightCtrl)) Then
            states = states Or DragDropKeyStates.ControlKey
        End If
        If (Input.Keyboard.IsKeyDown(Input.Key.LeftShift)) OrElse (Input.Keyboard.IsKeyDown(Input.Key.RightShift)) Then
            states = states Or DragDropKeyStates.ShiftKey
        End If
        If (Input.Keyboard.IsKeyDown(Input.Key.LeftAlt)) OrElse (Input.Keyboard.IsKeyDown(Input.Key.RightAlt)) Then
            states = states Or DragDropKeyStates.AltKey
        End If

        ' MouseButtonState converts to Boolean here, so True means Pressed, the enum's nonzero
        ' value.
        If Input.Mouse.LeftButton Then
            states = states Or DragDropKeyStates.LeftMouseButton
        End If

        If Input.Mouse.MiddleButton Then
            states = states Or DragDropKeyStates.MiddleMouseButton
        End If

        If Input.Mouse.RightButton Then
            states = states Or DragDropKeyStates.RightMouseButton
        End If

        KeyStates = states
    End Sub
    Public Sub SetIntoDragEventArgs(e As Telerik.Windows.DragDrop.DragEventArgs)
        e.Effects = Effects
        e.Handled = Not (NotHandled)
    End Sub
End Class
