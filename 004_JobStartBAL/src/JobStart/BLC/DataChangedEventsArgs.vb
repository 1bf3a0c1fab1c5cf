Imports System.ComponentModel
Imports JobStart_BAL.JobStart_BAL.BusinessEntities

Namespace JobStart.BLC
Public Class DataChangedEventsArgs
	Inherits EventArgs

	Public Enum ChangeType
		NoChange
		Inserted
		Updated
		Deleted
		NotesChange
	End Enum

	Private _BE As BaseEntity
	Private _ID As Integer
	Private _Change As ChangeType

	''' <summary>
	''' The ID and change kind come from the caller, and so does the changed entity, when given.
	''' </summary>
	Public Sub New(ByVal ID As Integer, ByVal Change As ChangeType, Optional ByVal BE As BaseEntity = Nothing)
		_BE = BE
		_ID = ID
		_Change = Change
	End Sub

	Public ReadOnly Property BE() As BaseEntity
		Get
			Return _BE
		End Get
	End Property
	Public ReadOnly Property ID() As Integer
		Get
			Return _ID
		End Get
	End Property
	Public ReadOnly Property Change() As ChangeType
		Get
			Return _Change
		End Get
	End Property

End Class
End Namespace
