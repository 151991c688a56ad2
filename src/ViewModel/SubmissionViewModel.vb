' Wraps a SubmissionInformation for binding. When Closing is called, it stores information through
' a new InformationFactory and raises SubmissionInformationChanged, but only if the wrapped
' information reports IsChanged. The parameterless constructor keeps the fresh instance from the
' field initializer.
Option Strict On
Option Explicit On

Imports CalroDor.Settings
Imports System.ComponentModel
Imports CalroDor.Domain

Namespace ViewModel

    Public Class SubmissionViewModel
        Inherits Domain.AChangeable
        Private _submissionInfo As New SubmissionInformation

        Public ReadOnly Property SubmissionInformation() As SubmissionInformation
            Get
                Return _submissionInfo
            End Get
        End Property

        Public Sub New(ByVal submissionInformation As CalroDor.Settings.SubmissionInformation)
            ' Replaces the default instance; a Nothing argument leaves the property Nothing, and
            ' Closing reads IsChanged without a check.
            _submissionInfo = submissionInformation
        End Sub

        Public Sub New()
        End Sub

        Public Event SubmissionInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of SubmissionInformation))

        Public Sub Closing()
            If SubmissionInformation.IsChanged Then
                Dim infoFac As New Settings.InformationFactory
                ' StoreInformation takes no argument, so what gets saved is decided inside the
                ' factory, not by _submissionInfo.
                infoFac.StoreInformation()
                RaiseEvent SubmissionInformationChanged(Me, New Domain.ERecordingEventArgs(Of SubmissionInformation)(_submissionInfo))
            End If
        End Sub

    End Class

End Namespace
