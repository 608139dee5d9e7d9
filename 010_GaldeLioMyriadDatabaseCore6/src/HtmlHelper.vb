' Wraps a single hidden WinForms WebBrowser as an HTML engine: converting HTML to plain text,
' encoding plain text as an HTML body, restyling every element with one inline style, and deleting
' chosen tags. It also applies an XSLT stylesheet to XML without the browser. One of the two
' initialise methods must run first, on a thread with a message loop, because each browser method
' marshals its work to the browser's owning thread with Invoke. Each of those methods replaces the
' browser's whole document, so a shared lock keeps the calls from overlapping.
Imports System.IO
Imports System.Drawing
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Windows.Forms
Imports GaldeLio.Common6

Public Class HtmlHelper
    Implements IDisposable
    Private WithEvents _browser As WebBrowser
    ''' <summary>
    ''' Serialises the browser methods, because each one opens a new document and reads it back, and
    ''' an overlapping call would overwrite the document before it is read.
    ''' </summary>
    Private _lock As New Object
    ''' <summary>
    ''' Tag names that NormaliseFont leaves unstyled when removeTags is set; those elements keep
    ''' their markup.
    ''' </summary>
    Public Property RemoveTagNames As New List(Of String) From {"script", "object", "style"}

    ''' <summary>
    ''' Creates the browser on the thread that DispatchService.Invoke runs on, and that thread then
    ''' owns the control for every later Invoke.
    ''' </summary>
    Public Sub InitialiseViaDispatcher()
        DispatchService.Invoke(Sub()
                                   _browser = New WebBrowser
                                   _browser.ScriptErrorsSuppressed = True
                                   _browser.Navigate("about:blank")
                               End Sub)
    End Sub

    Private Sub _browser_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs) Handles _browser.Navigated

    End Sub
    ''' <summary>
    ''' Lets the browser parse the markup and reads the body's rendered text, so
    ''' "&lt;p&gt;Hi&lt;/p&gt;" gives "Hi".
    ''' </summary>
    Public Function HtmlToText(html As String) As String
        Dim r As String
        ' Before initialisation this returns Nothing instead of throwing, and whitespace-only
        ' input comes back unchanged.
        If _browser Is Nothing Then Return Nothing
        If String.IsNullOrWhiteSpace(html) Then Return html

        r = html
        SyncLock _lock
            _browser.Invoke(Sub()
                                _browser.Document.OpenNew(False)
                                _browser.Document.Write(html)
                                ' If the body is missing or has no visible text, the original HTML
                                ' is returned instead.
                                If Not String.IsNullOrWhiteSpace(_browser.Document?.Body?.InnerText) Then
                                    r = _browser.Document.Body.InnerText
                                End If
                            End Sub)
        End SyncLock

        Return r
    End Function


    ''' <summary>
    ''' Encodes text as HTML with line breaks: "a&lt;b" CRLF "c" becomes "a&amp;lt;b&lt;br&gt;c",
    ''' and the result is the body's outer HTML, with the body tag included.
    ''' </summary>
    Public Function TextToHtmlBody(text As String) As String
        Dim r As String

        r = text
        SyncLock _lock
            _browser.Invoke(Sub()
                                _browser.Document.OpenNew(False)
                                ' CRLF is folded to LF first, so each Windows line break gives one
                                ' <br> rather than two.
                                text = System.Net.WebUtility.HtmlEncode(text.Replace(vbCrLf, vbLf))
                                text = text.Replace(vbLf, "<br>")
                                _browser.Document.Write(text)
                                r = _browser.Document.Body.OuterHtml
                            End Sub)
        End SyncLock

        Return r
    End Function

    ''' <summary>
    ''' Returns the input unchanged when cancellation is requested before the browser work starts.
    ''' Otherwise the result is the body's inner HTML, without the body tag.
    ''' </summary>
    Public Function NormaliseFont(html As String, family As String, bold As Boolean, size As Integer, italic As Boolean, documentBackround As Color, fontColour As Color, removeTags As Boolean, cancellationToken As Threading.CancellationToken) As String
        Dim r As String

        r = html
        SyncLock _lock
            If cancellationToken.IsCancellationRequested Then
                r = html
                Return r
            End If

            _browser.Invoke(Sub()
                                Dim st As String
                                Dim allElements As List(Of HtmlElement)
                                ' The token is checked again on the browser thread, because the
                                ' request may arrive while waiting for the lock. Leaving here
                                ' returns the original HTML.
                                If cancellationToken.IsCancellationRequested Then Exit Sub

                                _browser.Document.OpenNew(False)
                                _browser.Document.Write(html)

                                allElements = New List(Of HtmlElement)
                                ' Matching elements are gathered first and styled afterwards, so
                                ' the Document.All loop doesn't run while styles change.
                                For Each element As HtmlElement In _browser.Document.All
                                    Dim accept = True

                                    If removeTags Then
                                        For Each tagName In RemoveTagNames
                                            If tagName.Equals(element.TagName, StringComparison.InvariantCultureIgnoreCase) Then
                                                accept = False
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If accept Then
                                        allElements.Add(element)
                                    End If
                                Next

                                ' For "Arial", bold, not italic, size 12, black on white, this
                                ' builds "font-family:Arial;font-weight:bold;font-size:12pt;
                                ' color:#000000;background-color:White;". It replaces each
                                ' element's whole inline style.
                                st = $"font-family:{family};"
                                If bold Then st += "font-weight:bold;"
                                If italic Then st += "font-style:italic;"
                                st += $"font-size:{size}pt;"
                                st += $"color:{ColorTranslator.ToHtml(fontColour)};background-color:{ColorTranslator.ToHtml(documentBackround)};"
                                For Each element In allElements
                                    element.Style = st
                                Next
                                ' This is Nothing if the written HTML produced no body.
                                r = _browser.Document?.Body?.InnerHtml
                            End Sub)
        End SyncLock

        Return r
    End Function

    ''' <summary>
    ''' Blanks the outer HTML of each element whose tag matches one of the given names, ignoring
    ''' case, and returns the body's outer HTML.
    ''' </summary>
    Public Function RemoveTags(html As String, tags As List(Of String)) As String
        Dim r As String

        r = html
        SyncLock _lock
            _browser.Invoke(Sub()
                                _browser.Document.OpenNew(False)
                                _browser.Document.Write(html)
                                For Each element As HtmlElement In _browser.Document.All
                                    For Each tag In tags
                                        If tag.Equals(element.TagName, StringComparison.InvariantCultureIgnoreCase) Then
                                            element.OuterHtml = ""
                                            Exit For
                                        End If
                                    Next
                                Next
                                r = _browser.Document.Body.OuterHtml
                            End Sub)
        End SyncLock

        Return r
    End Function

    ''' <summary>
    ''' Shared by all instances and compiled once.
    ''' </summary>
    Private Shared _Transform As XslCompiledTransform
    Public Shared Function TransformXMLToHTML(inputXml As String, xsltString As String) As String
        ' source: https://stackoverflow.com/questions/15499848/vb-net-xsl-transformation
        Dim xsw As StringWriter
        ' Only the first successful load uses xsltString; after that every call applies that
        ' cached stylesheet whatever is passed. A failed load resets the cache and rethrows, so
        ' the next call tries again.
        If _Transform Is Nothing Then
            _Transform = New XslCompiledTransform()
            Using xr As XmlReader = XmlReader.Create(New StringReader(xsltString))
                Try
                    _Transform.Load(xr)
                Catch ex As Exception
                    _Transform = Nothing
                    Throw
                End Try
            End Using
        End If
        xsw = New StringWriter()

        Using xr As XmlReader = XmlReader.Create(New StringReader(inputXml))

            _Transform.Transform(xr, Nothing, xsw)
        End Using

        Return xsw.ToString()
    End Function

#Region "IDisposable"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the browser is a managed resource to release, and only when called from Dispose.
        If Not disposedValue Then
            If disposing Then
                _browser?.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
    End Sub
    ''' <summary>
    ''' Creates the browser on the caller's synchronisation context, so the caller's UI thread owns
    ''' it. It must be awaited from a thread that has a synchronisation context, because
    ''' TaskScheduler.FromCurrentSynchronizationContext throws otherwise.
    ''' </summary>
    Public Async Function InitialiseAsync() As Task
        Await System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                               _browser = New WebBrowser
                                                               _browser.ScriptErrorsSuppressed = True
                                                               _browser.Navigate("about:blank")
                                                           End Sub, System.Threading.CancellationToken.None, System.Threading.Tasks.TaskCreationOptions.None, Threading.Tasks.TaskScheduler.FromCurrentSynchronizationContext)
    End Function
#End Region

End Class
