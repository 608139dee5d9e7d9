' Shows a WPF wait cursor for as long as an instance is alive, and restores it on Dispose. The
' parameterless form sets the application-wide Mouse.OverrideCursor and increments a shared
' counter. The element form sets only that element's Cursor and leaves the counter alone. Dispose
' clears the global override only when the last counted instance goes away. Cursor changes run on
' the dispatcher when an Application exists, and any exceptions are swallowed.
Imports System.Windows
Imports System.Windows.Input

Public Class WaitCursor : Implements IDisposable

    ''' <summary>
    ''' This reference count mechanism is necessary because the mouse cursor can only be busy once, as it refers to a shared resource.
    ''' An issue arises when there are multiple overlapping processes that need 'busy' mouse indicators. The first WaitCursor object to
    ''' set mouse to busy resets it when it exits, even though the mouse may still be busy due to another process that created a WaitCursor
    ''' object still in progress.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _SharedMouseWaitCursorCount As Integer = 0

#Region "Create Wait cursor objects"
    Public Sub New()
        MyBase.New()

        ' increase the number of wait cursor objects that are holding the cursor to the wait icon
        System.Threading.Interlocked.Increment(_SharedMouseWaitCursorCount)

        ' Dispatcher.Invoke waits for the UI thread, so the override is already Wait when the
        ' constructor returns, whichever thread created the object.
        Try
            If Application.Current IsNot Nothing Then
                Application.Current.Dispatcher.Invoke(Sub()
                                                          If Not _IsDisposed Then Mouse.OverrideCursor = Cursors.Wait
                                                      End Sub)
            Else
                If _IsDisposed Then Exit Sub
                Mouse.OverrideCursor = Cursors.Wait
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This form is not reference-counted. Disposing any one instance resets that element's Cursor
    ''' to Nothing, even if another instance still targets the same element.
    ''' </summary>
    Public Sub New(element As FrameworkElement)
        MyBase.New()
        _Element = element

        Try
            If Application.Current IsNot Nothing Then
                Application.Current.Dispatcher.Invoke(Sub()
                                                          If Not _IsDisposed Then element.Cursor = Cursors.Wait
                                                      End Sub)
            Else
                If _IsDisposed Then Exit Sub
                element.Cursor = Cursors.Wait
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region    'constructor
    ''' <summary>
    ''' A Nothing value means the instance controls Mouse.OverrideCursor and counts toward the
    ''' shared total. Otherwise it controls only this element's Cursor.
    ''' </summary>
    Private _Element As FrameworkElement
    Private _DisableCursorOverride As Boolean
    Private _IsDisposed As Boolean = False

    ''' <summary>
    ''' Setting True clears this instance's cursor, and setting False restores Wait. Nothing happens
    ''' after disposal. For the global cursor this ignores the counter, so it also affects every
    ''' other live parameterless instance.
    ''' </summary>
    Public Property DisableCursorOverride As Boolean
        Get
            Return _DisableCursorOverride
        End Get
        Set(value As Boolean)
            _DisableCursorOverride = value
            Try
                If Application.Current IsNot Nothing Then
                    Application.Current.Dispatcher.Invoke(Sub()
                                                              If _IsDisposed Then Exit Sub
                                                              If _Element IsNot Nothing Then
                                                                  If value Then
                                                                      _Element.Cursor = Nothing
                                                                  Else
                                                                      _Element.Cursor = Cursors.Wait
                                                                  End If
                                                              Else
                                                                  If value Then
                                                                      Mouse.OverrideCursor = Nothing
                                                                  Else
                                                                      Mouse.OverrideCursor = Cursors.Wait
                                                                  End If
                                                              End If
                                                          End Sub)
                Else
                    If _IsDisposed Then Exit Property
                    If _Element IsNot Nothing Then
                        If value Then
                            _Element.Cursor = Nothing
                        Else
                            _Element.Cursor = Cursors.Wait
                        End If
                    Else
                        If value Then
                            Mouse.OverrideCursor = Nothing
                        Else
                            Mouse.OverrideCursor = Cursors.Wait
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Repeated calls return here, so each instance decrements the shared count at most once.
        If _IsDisposed Then Exit Sub
        _IsDisposed = True
        _DisableCursorOverride = False

        ' Example: two live parameterless instances give a count of 2. Disposing the first drops
        ' it to 1 and returns with Wait still shown. Disposing the second drops it to 0 and goes
        ' on to clear the override. The > 0 guard keeps the count from going negative.
        If _Element Is Nothing Then
            If _SharedMouseWaitCursorCount > 0 Then
                System.Threading.Interlocked.Decrement(_SharedMouseWaitCursorCount)
            End If
            If _SharedMouseWaitCursorCount > 0 Then Exit Sub
        End If

        ' The reset runs on the UI thread when an Application exists, and exceptions are swallowed
        ' so Dispose itself does not throw.
        Try
            If Application.Current IsNot Nothing Then
                Application.Current.Dispatcher.Invoke(Sub()
                                                          If _Element IsNot Nothing Then
                                                              _Element.Cursor = Nothing
                                                          Else
                                                              Mouse.OverrideCursor = Nothing
                                                          End If
                                                      End Sub)
            Else
                If _Element IsNot Nothing Then
                    _Element.Cursor = Nothing
                Else
                    Mouse.OverrideCursor = Nothing
                End If
            End If
        Catch ex As Exception
        Finally
            ' Runs even when the reset threw, so the instance never keeps the element reference
            ' after Dispose.
            If _Element IsNot Nothing Then _Element = Nothing
        End Try
    End Sub
#End Region
End Class
