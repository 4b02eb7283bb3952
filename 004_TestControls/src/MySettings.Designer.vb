Option Strict On
Option Explicit On

Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As MySettings

    Private Shared m_SyncObject As Object = New Object

    Public Sub New()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            If defaultInstance Is Nothing Then
                SyncLock m_SyncObject
                    If defaultInstance Is Nothing Then
                        defaultInstance = New MySettings()
                    End If
                End SyncLock
            End If
            Return defaultInstance
        End Get
    End Property
End Class
