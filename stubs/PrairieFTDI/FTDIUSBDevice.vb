' STAND-IN: neither the FTDI D2XX USB wrapper nor the Quad GaAsP controller box behind it can be
' had here. This file keeps only the members that clsQuadGaAsPControllerUnit calls and answers
' them from plain simulated boxes (ControllerBox below), so the program's own classes run.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace PrairieFTDI.USB.D2XX.Classic

    Public Structure FT_DEVICE_INFO
        Public Index As Integer
        Public Flags As Integer
        Public ID As Integer
        Public SerialNumber As String
    End Structure

    ''' <summary>
    ''' Stand-in for one USB serial link. Every call sets FT_Status: FT_OK, or FT_INVALID_HANDLE
    ''' while no box is open.
    ''' </summary>
    Public Class FTDIUSBDevice
        Public Const FT_OK As Integer = 0
        Public Const FT_INVALID_HANDLE As Integer = 1
        Public Const FT_DEVICE_NOT_OPENED As Integer = 3
        Public Const FT_IO_ERROR As Integer = 4
        Public Const FT_BAUD_115200 As Integer = 115200
        Public Const FT_DATA_BITS_8 As Byte = 8
        Public Const FT_STOP_BITS_1 As Byte = 0
        Public Const FT_PARITY_NONE As Byte = 0

        Public FT_Handle As Integer
        Public FT_Status As Integer = FT_OK
        Public FT_In_Buffer(255) As Byte

        Private Shared m_LastHandle As Integer
        Private m_Box As ControllerBox

        Public Function GetDeviceInfoList() As FT_DEVICE_INFO()
            Dim boxes As List(Of ControllerBox) = ControllerBox.Attached()
            Dim infoList(boxes.Count - 1) As FT_DEVICE_INFO
            For i As Integer = 0 To boxes.Count - 1
                infoList(i).Index = i
                infoList(i).ID = ControllerBox.DeviceID
                infoList(i).SerialNumber = boxes(i).SerialNumber
                infoList(i).Flags = If(boxes(i).IsOpen, 1, 0)
            Next
            FT_Status = FT_OK
            Return infoList
        End Function

        Public Function OpenByIndex(ByVal index As Integer) As Boolean
            Dim boxes As List(Of ControllerBox) = ControllerBox.Attached()
            If m_Box IsNot Nothing OrElse index < 0 OrElse index >= boxes.Count OrElse boxes(index).IsOpen Then
                FT_Status = FT_DEVICE_NOT_OPENED
                Return False
            End If
            m_Box = boxes(index)
            m_Box.IsOpen = True
            m_LastHandle += 1
            FT_Handle = m_LastHandle
            FT_Status = FT_OK
            Return True
        End Function

        Public Sub Close()
            If m_Box IsNot Nothing Then
                m_Box.IsOpen = False
                m_Box.Output.Clear()
            End If
            m_Box = Nothing
            FT_Handle = 0
        End Sub

        Private Function IsOpen() As Boolean
            FT_Status = If(m_Box Is Nothing, FT_INVALID_HANDLE, FT_OK)
            Return FT_Status = FT_OK
        End Function

        Public Function ResetDevice() As Boolean
            Return IsOpen()
        End Function

        Public Function SetBaudRate(ByVal baudRate As Integer) As Boolean
            Return IsOpen()
        End Function

        Public Function SetDataCharacteristics(ByVal dataBits As Byte, ByVal stopBits As Byte, ByVal parity As Byte) As Boolean
            Return IsOpen()
        End Function

        Public Function Purge() As Boolean
            If Not IsOpen() Then Return False
            m_Box.Output.Clear()
            Return True
        End Function

        ''' <summary>Bytes waiting to be read.</summary>
        Public Function Get_USB_Device_Queue_Status() As Integer
            If Not IsOpen() Then Return 0
            Return m_Box.Output.Count
        End Function

        Public Function WriteString(ByVal text As String) As Boolean
            If Not IsOpen() Then Return False
            m_Box.Receive(text)
            Return True
        End Function

        Public Function FT_Read_Bytes(ByVal handle As Integer, ByVal buffer As IntPtr, ByVal count As Integer, ByRef bytesRead As Integer) As Integer
            bytesRead = 0
            If m_Box Is Nothing OrElse handle <> FT_Handle Then Return FT_INVALID_HANDLE
            bytesRead = Math.Min(count, m_Box.Output.Count)
            Marshal.Copy(m_Box.Output.ToArray(), 0, buffer, bytesRead)
            m_Box.Output.RemoveRange(0, bytesRead)
            Return FT_OK
        End Function
    End Class

    ''' <summary>
    ''' STAND-IN for a Quad GaAsP controller box with four channels. The attached boxes are listed
    ''' by serial number in the QUADGAASP_UNITS environment variable, separated by commas: one box
    ''' (00000001) when it is unset, none when it is empty. A serial number followed by ":off"
    ''' marks a box that is attached but does not answer. A box keeps its state while the process
    ''' runs and prints every command it receives, with its reply, to standard output.
    ''' </summary>
    Public Class ControllerBox
        Public Const DeviceID As Integer = &H40398EE
        Public Const UnitsVariable As String = "QUADGAASP_UNITS"
        Private Shared ReadOnly m_Boxes As New Dictionary(Of String, ControllerBox)

        Public ReadOnly SerialNumber As String
        Public Answering As Boolean = True
        Public IsOpen As Boolean
        ''' <summary>Replies not yet read, each ended by a null byte.</summary>
        Public ReadOnly Output As New List(Of Byte)
        ''' <summary>
        ''' Settings keyed by their query, for example "Gain 2" = "450", "Fan 1" = "On",
        ''' "Config 3 Peltier" = "Rear", "Rb 4" = "1.500" (seconds) and "Mt" = "False".
        ''' </summary>
        Public ReadOnly State As New Dictionary(Of String, String)

        Private Sub New(ByVal serialNumber As String)
            Me.SerialNumber = serialNumber
            For pmt As Integer = 1 To 4
                State("Gain " & pmt) = "0"
                For Each feature As String In {"Fan", "Peltier", "Power"}
                    State(feature & " " & pmt) = "On"
                Next
                For Each feature As String In {"Gain", "Fan", "Peltier", "Power"}
                    State("Config " & pmt & " " & feature) = "Front"
                Next
                State("Rb " & pmt) = 0.ToString("0.000")
            Next
            State("Mt") = "False"
        End Sub

        Public Shared Function Find(ByVal serialNumber As String) As ControllerBox
            SyncLock m_Boxes
                If Not m_Boxes.ContainsKey(serialNumber) Then m_Boxes(serialNumber) = New ControllerBox(serialNumber)
                Return m_Boxes(serialNumber)
            End SyncLock
        End Function

        Public Shared Function Attached() As List(Of ControllerBox)
            Dim setting As String = Environment.GetEnvironmentVariable(UnitsVariable)
            If setting Is Nothing Then setting = "00000001"
            Dim boxes As New List(Of ControllerBox)
            For Each entry As String In setting.Split(","c)
                Dim parts() As String = entry.Trim().Split(":"c)
                If parts(0) = "" Then Continue For
                Dim box As ControllerBox = Find(parts(0))
                box.Answering = Not (parts.Length > 1 AndAlso parts(1).Trim().ToLower() = "off")
                boxes.Add(box)
            Next
            Return boxes
        End Function

        ''' <summary>Takes one command, ended by a null byte, and queues its reply.</summary>
        Public Sub Receive(ByVal text As String)
            Dim command As String = text.TrimEnd(ChrW(0)).Trim()
            If Not Answering Then
                Console.WriteLine("[unit " & SerialNumber & "] " & command & " -> (no answer)")
                Return
            End If
            Dim reply As String = Answer(command)
            Console.WriteLine("[unit " & SerialNumber & "] " & command & " -> " & reply.Replace(vbLf, " ").Replace(vbCr, ""))
            Output.AddRange(System.Text.Encoding.ASCII.GetBytes(reply & ChrW(0)))
        End Sub

        Private Function Answer(ByVal command As String) As String
            Dim words() As String = command.Split(" "c)
            Select Case True
                Case command = "V?"
                    Return "Quad GaAsP Controller V1.02"
                Case command = "Rb"
                    Return State("Rb 1") & vbLf & State("Rb 2") & vbLf & State("Rb 3") & vbLf & State("Rb 4") & vbCr
                Case words(0) = "Rb" AndAlso words.Length = 2
                    For pmt As Integer = 1 To 4
                        State("Rb " & pmt) = Double.Parse(words(1)).ToString("0.000")
                    Next
                    Return ""
                Case command = "Mt 1" OrElse command = "Mt 0"
                    State("Mt") = (words(1) = "1").ToString()
                    Return ""
                Case State.ContainsKey(command)
                    Return State(command)
                Case State.ContainsKey(command.Substring(0, Math.Max(0, command.LastIndexOf(" "c))))
                    ' A setter: the query followed by the new value.
                    State(command.Substring(0, command.LastIndexOf(" "c))) = words(words.Length - 1)
                    Return ""
            End Select
            Return "Error"
        End Function
    End Class

End Namespace
