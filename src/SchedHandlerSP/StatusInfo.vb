' Keeps an error count, the latest error message and the last healthy time; AddError and
' AddHealthy update them under one lock, and GetBufferedCopy copies all three under that same
' lock.
Option Strict On
Option Explicit On

Public Class StatusInfo
    Private m_NumErrors As Integer
    Private m_LastError As String
    Private m_LastHealthy As DateTime
    ''' <summary>
    ''' Shared by AddError, AddHealthy and GetBufferedCopy.
    ''' </summary>
    Private m_Lock As New Object

    Public Property NumErrors() As Integer
        Get
            Return m_NumErrors
        End Get
        Set(ByVal Value As Integer)
            m_NumErrors = Value
        End Set
    End Property

    Public Property LastError() As String
        Get
            Return m_LastError
        End Get
        Set(ByVal Value As String)
            m_LastError = Value
        End Set
    End Property

    Public Property LastHealthy() As DateTime
        Get
            Return m_LastHealthy
        End Get
        Set(ByVal Value As DateTime)
            m_LastHealthy = Value
        End Set
    End Property

    Public Sub AddError(ByVal pError As String)
        SyncLock m_Lock
            ' Both fields change inside the lock, so GetBufferedCopy sees either both updates or
            ' neither.
            m_NumErrors = m_NumErrors + 1
            m_LastError = pError
        End SyncLock
    End Sub

    Public Sub AddHealthy()
        SyncLock m_Lock
            ' Uses local time, not UTC.
            m_LastHealthy = DateTime.Now
        End SyncLock
    End Sub

    Public Function GetBufferedCopy() As StatusInfo
        SyncLock m_Lock
            ' The copy gets its own new lock object.
            Dim CopyRes As New StatusInfo()
            CopyRes.m_NumErrors = m_NumErrors
            CopyRes.m_LastError = m_LastError
            CopyRes.m_LastHealthy = m_LastHealthy

            Return CopyRes
        End SyncLock
    End Function
End Class
