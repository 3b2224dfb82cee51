' Stand-in for the licence server of part 001, which cannot be had. A small HTTP server on this machine,
' started by the test or example that needs it at the address of the settings file: it refuses every
' licence, activation and session request, in the reply format the part parses (AppUtility.SplitByDelimiter).
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace Stubs
    Public NotInheritable Class LicenseServer
        Implements IDisposable

        ' the separator of the reply's fields, as AppUtility.SplitByDelimiter has it
        Private Const Delimiter As String = "íáO"
        Private ReadOnly listener As New HttpListener()
        Private ReadOnly asked As New List(Of String)

        ''' <summary>
        ''' Starts answering at the address (an http:// prefix of this machine).
        ''' </summary>
        Public Sub New(ByVal address As String)
            Dim uri As New Uri(address)
            listener.Prefixes.Add(uri.Scheme & "://" & uri.Authority & "/")
            listener.Start()
            Dim worker As New Thread(AddressOf Serve)
            worker.IsBackground = True
            worker.Start()
        End Sub

        ''' <summary>
        ''' The addresses asked so far.
        ''' </summary>
        Public ReadOnly Property Requests As String()
            Get
                SyncLock asked
                    Return asked.ToArray()
                End SyncLock
            End Get
        End Property

        Private Sub Serve()
            Do
                Dim context As HttpListenerContext
                Try
                    context = listener.GetContext()
                Catch ex As Exception
                    Return
                End Try
                Dim address As String = context.Request.RawUrl
                SyncLock asked
                    asked.Add(address)
                End SyncLock
                ' refused: status, valid = False, message
                Dim reply As Byte() = Encoding.UTF8.GetBytes(String.Join(Delimiter, {"refused", "False", "No licence is registered for " & address}))
                context.Response.ContentType = "text/plain; charset=utf-8"
                context.Response.OutputStream.Write(reply, 0, reply.Length)
                context.Response.Close()
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class
End Namespace
