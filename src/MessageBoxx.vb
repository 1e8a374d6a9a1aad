' Centers the next standard dialog box shown on the UI thread over an owner form. The constructor
' queues a search on the owner's message loop. Each search enumerates the current thread's windows
' and moves the first one with the dialog window class so it is centered on the owner's bounds. If
' no dialog is found, the search queues itself again, for at most ten attempts in total. Dispose
' makes the shared counter negative so that any queued search returns at once.
Imports System.Runtime.InteropServices
Imports System.Text

Public Class MessageBoxx
    Implements IDisposable

    ' P/Invoke code from pinvoke.net model
    Private Delegate Function EnumThreadWndProc(ByVal hWnd As IntPtr, ByVal lp As IntPtr) As Boolean

    <DllImport("user32.dll")> _
    Private Shared Function EnumThreadWindows(ByVal tid As Integer, ByVal callback As EnumThreadWndProc, ByVal lp As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll")> _
    Private Shared Function GetCurrentThreadId() As Integer
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function GetClassName(ByVal hWnd As IntPtr, ByVal buffer As StringBuilder, ByVal buflen As Integer) As Integer
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef rc As RECT) As Boolean
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal repaint As Boolean) As Boolean
    End Function

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure
    ' Launch the timer when the form is shown
    Public Sub New(ByVal owner As Form)
        Try
            mOwner = owner
            ' BeginInvoke posts the search instead of running it now, so it runs later from the
            ' message loop, once the dialog may already exist.
            owner.BeginInvoke(New MethodInvoker(AddressOf findDialog))

        Catch ex As Exception

        End Try


    End Sub

    ' Use a counter to prevent endless looping
    Private Sub findDialog()
        ' A negative count means Dispose has run, so stop without searching or rescheduling.
        If mTries < 0 Then Return
        Dim result As Boolean = EnumThreadWindows(GetCurrentThreadId(), AddressOf checkWindow, IntPtr.Zero)
        ' EnumThreadWindows returns True only when the callback never returned False, that is,
        ' when no dialog was found.
        If result Then
            ' Didn't find a message box, reschedule the timer
            If Threading.Interlocked.Increment(mTries) < 10 Then mOwner.BeginInvoke(New MethodInvoker(AddressOf findDialog))
        End If
    End Sub

    Private Function checkWindow(ByVal hWnd As IntPtr, ByVal lp As IntPtr) As Boolean
        ' Checks if <hWnd> is a dialog
        Dim sb As New StringBuilder(260)
        GetClassName(hWnd, sb, sb.Capacity)
        ' "#32770" is the standard dialog window class. Any other class returns True so
        ' enumeration continues.
        If sb.ToString <> "#32770" Then Return True ' Not a dialog


        ' Found the dialog, get client coordinates
        Dim nuevo_tamano As New Rectangle(Me.mOwner.Location, Me.mOwner.Size)
        Dim dlgRect As RECT
        GetWindowRect(hWnd, dlgRect)

        ' Align dialog with the form
        MoveWindow(hWnd, (nuevo_tamano.Left + (nuevo_tamano.Width - dlgRect.Right + dlgRect.Left) \ 2), (nuevo_tamano.Top + (nuevo_tamano.Height - dlgRect.Bottom + dlgRect.Top) \ 2), dlgRect.Right - dlgRect.Left, dlgRect.Bottom - dlgRect.Top, True)
        Return False ' Done, stop enumerating
    End Function
    Private mTries As Integer = 0
    Private mOwner As Form
    Public Sub Dispose() Implements IDisposable.Dispose
        mTries = -1
    End Sub
End Class
