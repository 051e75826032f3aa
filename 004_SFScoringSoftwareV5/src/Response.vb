Option Compare Text

''' <summary>
''' This class holds information about the questions that were asked for a current project.
''' </summary>
Public Class Response

	''' <summary>
	''' The Value of the Response
	''' </summary>
	Public Property Value() As Integer

	''' <summary>
	''' The Displayed text of the Response
	''' </summary>
	Public Property ResponseText() As String

End Class

''' <summary>
''' This is a collection of all the responses for a current project.
''' </summary>
Public Class Responses
	Inherits CollectionBase

	''' <summary>
	''' Add accepts only Response, so the cast in the indexer succeeds for every element added
	''' through it.
	''' </summary>
	Public Sub Add(ByVal pResponse As Response)
		List.Add(pResponse)
	End Sub
	''' <summary>
	''' An index outside 0 to Count-1 is ignored without error, unlike the indexer below.
	''' </summary>
	Public Sub Remove(ByVal iIndex As Integer)
		' Check to see if there is a widget at the supplied index.
		If iIndex <= Count - 1 And iIndex >= 0 Then
			' Call base class collection to remove the object
			List.RemoveAt(iIndex)
		End If
	End Sub

	Default Public ReadOnly Property Items(ByVal iIndex As Integer) As Response
		Get
			Return CType(List(iIndex), Response)
		End Get
	End Property

End Class
