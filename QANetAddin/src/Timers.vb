Imports System.Threading

''' <summary>
''' One idle timer per product. RunTimer starts it again after an analysis and StopTimer stops it
''' while one runs; when it runs out, the product's licence is given back. Both are WaitCallbacks
''' that take the product.
''' </summary>
Public Class Timers
    Private Const IdleMilliseconds As Integer = 10 * 60 * 1000

    Private Shared ReadOnly idleTimers As New Hashtable

    Public Shared Sub RunTimer(ByVal product As Object)
        SyncLock idleTimers
            If Not idleTimers.ContainsKey(product) Then
                idleTimers(product) = New Timer(AddressOf IdleOut, product, Timeout.Infinite, Timeout.Infinite)
            End If
            CType(idleTimers(product), Timer).Change(IdleMilliseconds, Timeout.Infinite)
        End SyncLock
        WriteLog("Timer started for " & CStr(product))
    End Sub

    Public Shared Sub StopTimer(ByVal product As Object)
        SyncLock idleTimers
            If idleTimers.ContainsKey(product) Then
                CType(idleTimers(product), Timer).Change(Timeout.Infinite, Timeout.Infinite)
            End If
        End SyncLock
        WriteLog("Timer stopped for " & CStr(product))
    End Sub

    Private Shared Sub IdleOut(ByVal product As Object)
        WriteLog("Idle time out for " & CStr(product))
        Licence.releaseFlexLM(True)
    End Sub
End Class
