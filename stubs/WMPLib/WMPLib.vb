' Stand-in for Windows Media Player's ActiveX control (AxWMPLib and WMPLib), which is COM and can't be had here.
' It holds only what UDPClient2 uses. Setting URL opens that URL with an HTTP request, as the real player
' starts on its own; when it can't be opened, MediaError tells the URL and the failure's code.
' Ctlcontrols.stop() closes what is open. It plays no sound.
Imports System.ComponentModel
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms

Namespace WMPLib

    Public Interface IWMPErrorItem
        ReadOnly Property errorCode As Integer
    End Interface

    Public Interface IWMPMedia2
        ReadOnly Property sourceURL As String
        ReadOnly Property [Error] As IWMPErrorItem
    End Interface

    Public Interface IWMPControls
        Sub [stop]()
    End Interface

End Namespace

Namespace AxWMPLib

    Public Class _WMPOCXEvents_MediaErrorEvent
        Public pMediaObject As Object

        Public Sub New(ByVal pMediaObject As Object)
            Me.pMediaObject = pMediaObject
        End Sub
    End Class

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize, WMPLib.IWMPControls

        Dim strURL As String
        Dim opening As Object               'the open that stop() has not ended
        Dim openResponse As WebResponse

        Public Event MediaError(ByVal sender As Object, ByVal e As _WMPOCXEvents_MediaErrorEvent)

        Public Property OcxState As AxHost.State

        Public ReadOnly Property Ctlcontrols As WMPLib.IWMPControls
            Get
                Return Me
            End Get
        End Property

        Public Property URL As String
            Get
                Return strURL
            End Get
            Set(ByVal value As String)
                ' Unlike the real player, which loads and plays the media at the new URL, this
                ' only sends one HTTP request and holds its response open until stop() or the next
                ' URL.
                [stop]()
                strURL = value
                Dim open As New Object()
                opening = open
                Dim context As SynchronizationContext = SynchronizationContext.Current
                ThreadPool.QueueUserWorkItem(
                    Sub(state)
                        Try
                            Dim response As WebResponse = WebRequest.Create(value).GetResponse()
                            SyncLock Me
                                If opening Is open Then openResponse = response Else response.Close()
                            End SyncLock
                        Catch ex As Exception
                            ' Here errorCode is the .NET exception's HResult, not one of Windows
                            ' Media Player's own media error codes.
                            context.Post(Sub(s) RaiseEvent MediaError(Me, New _WMPOCXEvents_MediaErrorEvent(New MediaItem(value, ex.HResult))), Nothing)
                        End Try
                    End Sub)
            End Set
        End Property

        Public Sub [stop]() Implements WMPLib.IWMPControls.stop
            SyncLock Me
                opening = Nothing
                If openResponse IsNot Nothing Then openResponse.Close()
                openResponse = Nothing
            End SyncLock
        End Sub

        ''' <summary>
        ''' Empty in this stub, and OcxState is never read, so no designer-saved player settings are
        ''' applied as the real ActiveX host applies them.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Class MediaItem
            Implements WMPLib.IWMPMedia2, WMPLib.IWMPErrorItem

            ReadOnly url As String
            ReadOnly code As Integer

            Public Sub New(ByVal url As String, ByVal code As Integer)
                Me.url = url
                Me.code = code
            End Sub

            Public ReadOnly Property sourceURL As String Implements WMPLib.IWMPMedia2.sourceURL
                Get
                    Return url
                End Get
            End Property

            Public ReadOnly Property [Error] As WMPLib.IWMPErrorItem Implements WMPLib.IWMPMedia2.Error
                Get
                    Return Me
                End Get
            End Property

            Public ReadOnly Property errorCode As Integer Implements WMPLib.IWMPErrorItem.errorCode
                Get
                    Return code
                End Get
            End Property
        End Class

    End Class

End Namespace
