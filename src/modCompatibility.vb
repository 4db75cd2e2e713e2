' Holds helpers for native calls and for the user interface. PinPtr and PinArray each hand out an
' IntPtr for a native call, and their Dispose releases the memory behind it. Separately, the
' module keeps the main form, reports elapsed seconds, appends list box lines from any thread, and
' pulls a version string out of firmware text.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Text.RegularExpressions

'---------------------------------------------------------------------------------
' File name: modCompatibility.vb
'
' Description: This module contains utility functions that are missing in the
' upgraded VB.NET environment.

''' <summary>
''' Pins an object in place, such as an array, so native code can fill it through Ptr. A
''' structure would be boxed, and native writes would reach only that copy.
''' </summary>
Public Class PinPtr(Of SomeType As Class)
Implements IDisposable
    Private disposedValue As Boolean = False
    Private m_handle As Runtime.InteropServices.GCHandle
    Public ReadOnly Property Ptr As IntPtr
        Get
            ' The address stays valid only until Dispose frees the handle; reading it afterwards
            ' is not guarded.
            Ptr = m_handle.AddrOfPinnedObject()
        End Get
    End Property
    Public Sub New(ByRef data As SomeType)
        m_handle = Runtime.InteropServices.GCHandle.Alloc(data, Runtime.InteropServices.GCHandleType.Pinned)
    End Sub
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                m_handle.Free()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Copies each element into its own unmanaged block and builds an unmanaged table of those block
''' addresses, so Ptr fits a native parameter taking an array of pointers to structures; native
''' writes reach the copies, not data.
''' </summary>
Public Class PinArray(Of SomeType)
Implements IDisposable

    Private m_ptr As IntPtr = IntPtr.Zero
    Private m_array() As IntPtr = Nothing
    Private Sub Initialize(ByVal data As IEnumerable(Of SomeType), ByVal count As Integer)
        ' With no elements nothing is allocated, so Ptr stays IntPtr.Zero and Count reports 0.
        If count = 0 Then
            Exit Sub
        End If
        ' Every block gets the first element's size; for example, three 12-byte structures give
        ' three 12-byte blocks plus a three-entry table of 8 bytes each in a 64-bit process.
        Dim isize As Integer = Runtime.InteropServices.Marshal.SizeOf(data(0))
        ReDim m_array(count - 1)

        ' m_array(0) only supplies the IntPtr type to SizeOf, giving the size of one table entry.
        m_ptr = Runtime.InteropServices.Marshal.AllocHGlobal(count * Runtime.InteropServices.Marshal.SizeOf(m_array(0)))
        For idx As Integer = 0 To count - 1
            m_array(idx) = Runtime.InteropServices.Marshal.AllocHGlobal(isize)
            Runtime.InteropServices.Marshal.StructureToPtr(data(idx), m_array(idx), False)
        Next
        ' Writes the collected block addresses into the unmanaged table that Ptr exposes.
        Runtime.InteropServices.Marshal.Copy(m_array, 0, m_ptr, count)
    End Sub
    Public Sub New(ByVal data As List(Of SomeType))
        Initialize(data, data.Count)
    End Sub
    Public Sub New(ByVal data() As SomeType)
        Initialize(data, data.Count)
    End Sub
    Public ReadOnly Property Ptr As IntPtr
        Get
            Ptr = m_ptr
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            If IsNothing(m_array) Then
                Count = 0
            Else
                Count = m_array.Count
            End If
        End Get
    End Property

#Region "IDisposable Support"
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The m_ptr check and the reset below make a second Dispose, or disposing an empty
        ' instance, free nothing.
        If m_ptr <> IntPtr.Zero Then
            For idx As Integer = 0 To m_array.Count - 1
                Runtime.InteropServices.Marshal.FreeHGlobal(m_array(idx))
            Next
            Runtime.InteropServices.Marshal.FreeHGlobal(m_ptr)
        End If
        m_ptr = IntPtr.Zero
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
module modCompatibility

Private m_MainForm As frmMain = Nothing
Public Property MainForm() As frmMain
    Get
        MainForm = m_MainForm
    End Get
    Set(ByVal Value As frmMain)
        m_MainForm = Value
    End Set
End Property

Class PVStopWatch
    '---------------------------------------------------------------------------------
    ' Simple stopwatch class that reports the time elapsed since it was first used,
    '  in seconds.

    Private Shared m_oStopwatch As Stopwatch = Stopwatch.StartNew()

    ''' <summary>
    ''' Counts from when the shared stopwatch field is initialised, so 1234 elapsed milliseconds
    ''' gives 1.234.
    ''' </summary>
    Public Shared Function Now() As Double
        Return Math.Round(m_oStopwatch.ElapsedMilliseconds / 1000, 6)
    End Function

End Class

''' <summary>
''' Invokes add text to a list box in a thread-safe manner.
''' </summary>
''' <param name="oListBox">List box object to add the text to</param>
''' <param name="sText"> String to add to the listbox</param>
Private Delegate Sub AddListBoxTextDelegate(ByVal oListBox As ListBox, ByVal sText As String)

Public Sub AddListBoxText(ByVal oListBox As ListBox, ByVal sText As String)
    ' From a worker thread the call re-posts itself to the list box's UI thread and returns at
    ' once without waiting for the add.
    If oListBox.InvokeRequired Then
        oListBox.BeginInvoke(New AddListBoxTextDelegate(AddressOf AddListBoxText), New Object() {oListBox, sText})
        Exit Sub
    End If
    With oListBox
        .Items.Add(sText)
        ' Scrolls so the newly added last line is visible.
        .TopIndex = .Items.Count - 1
    End With
    oListBox.Refresh()
End Sub

Public Function ParsePrairieFirmwareVersion(ByVal input As String) As String
    ' Null or empty input leaves this default.
    ParsePrairieFirmwareVersion = "N/A"

    If input IsNot Nothing AndAlso input <> String.Empty Then
        Dim rxMatch As Regex = New Regex("V\d\.\d+")
        If rxMatch.IsMatch(input) Then
            ' Substring(1) drops the V, so "Rev V2.15 build" gives "2.15".
            ParsePrairieFirmwareVersion = rxMatch.Match(input).Value.Substring(1)
        Else
            ' Without the V pattern the text is cut at the first line feed, carriage return or
            ' null; "abc" followed by a carriage return gives "abc", while no terminator, or one
            ' at index 0, returns the whole input.
            Dim versionStart As Integer = input.IndexOfAny(New Char() {ControlChars.Lf, ControlChars.Cr, ControlChars.NullChar})
            If versionStart > 0 Then
                ParsePrairieFirmwareVersion = input.Substring(0, versionStart)
            Else
                ParsePrairieFirmwareVersion = input
            End If
        End If
    End If
End Function
End module
