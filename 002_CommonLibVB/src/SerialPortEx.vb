' Wraps SerialPort with 8 data bits, no parity, one stop bit, a 750 ms write timeout and a 16384
' byte write buffer. It can also turn the DataReceived notification into per-byte and per-batch
' events. Open and Close swallow their exceptions, so callers check IsOpen to learn whether the
' port opened.
Option Explicit On
Imports System.IO.Ports

Public Class SerialPortEx

    Inherits SerialPort

    Public Event ByteReceived(ByVal b As Byte)
    Public Event ByteCollectionReceived(ByVal bytes As Generic.List(Of Byte))

    Public Sub New(Optional ByVal use_data_received_event As Boolean = True)
        MyBase.New()

        Me.WriteTimeout = 750

        Me.DataBits = 8
        Me.Parity = IO.Ports.Parity.None
        Me.StopBits = IO.Ports.StopBits.One

        Me.WriteBufferSize = 16384


        If use_data_received_event Then
            AddHandler DataReceived, AddressOf _DataReceived
        End If

        _use_data_received_event = use_data_received_event

    End Sub

    Private ReadOnly _use_data_received_event As Boolean = True

    Private Sub _DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        Dim b As Byte
        Dim bytes As Generic.List(Of Byte) = New Generic.List(Of Byte)

        ' entro solo se ci sono dati da leggere
        Try

            ' Drains every byte available now, raising ByteReceived for each byte and
            ' ByteCollectionReceived once for the batch. These events run on the thread SerialPort
            ' uses for DataReceived, and a read error silently drops the rest.
            While Me.BytesToRead > 0
                b = Me.ReadByte()
                bytes.Add(b)

                RaiseEvent ByteReceived(b)
            End While

            RaiseEvent ByteCollectionReceived(bytes)
        Catch ex As Exception
        End Try

    End Sub

    Public Overloads Sub Open()
        Try
            MyBase.Open()
            ' Suppresses finalization of the base stream while the port is open; Dispose
            ' re-registers it before the base disposal runs.
            GC.SuppressFinalize(Me.BaseStream)


        Catch ex As Exception
        End Try
    End Sub
    Public Overloads Sub Close()
        If Me.IsOpen Then
            Try
                MyBase.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Overloads Sub Dispose()
        Me.Dispose(True)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing And Me.Container IsNot Nothing Then
            Me.Container.Remove(Me)
        End If
        Try
            GC.ReRegisterForFinalize(Me.BaseStream)

        Catch ex As Exception
        End Try

        MyBase.Dispose(disposing)
    End Sub

End Class
