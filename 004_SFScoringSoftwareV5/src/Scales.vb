Option Compare Text

''' <summary>
''' This class holds information about the scales asked for a current project.
''' </summary>
Public Class Scale

	''' <summary>
	''' Items is created here, so loops over Scale.Items need no null check on a new Scale.
	''' </summary>
	Public Sub New()
		Items = New Items()
	End Sub
#Region "ClassProperties"
	''' <summary>
	''' The source Scale Name Unique identifier for each scale.(SF9Code)
	''' </summary>
	'''<remarks>The Scale ID should directly reflect the element in the main dictionary</remarks>
	Public Property ScaleName() As String

	''' <summary>
	''' An optional description of the scale. (ICD9)
	''' </summary>
	Public Property ScaleDescription() As String

	''' <summary>
	''' The score of the object. Even though many scales have sub-items as in case of Physical Function(Daily Activities) and
	''' Health related Quality of Life both these sub-items can be arranged as items in a main Scale and scored.
	''' </summary>
	''' <value>Uses Integer Values</value>
	''' <remarks>Items within a Scale can be defined which are used to store the individual values as specified by each office</remarks>
	Public Property ScaleScore() As Integer

	''' <summary>
	''' The order provided by the XML data set(Questionnaire)
	''' </summary>
	Public Property DataOrder() As Integer

	Public Property FoundInDataSet() As Boolean

	''' <summary>
	''' The setter can replace the collection, including with Nothing, which would break the
	''' item loops in modScoring.
	''' </summary>
	Public Property Items() As Items


#End Region

End Class

''' <summary>
''' This is a collection of all the Scales for a current project.
''' </summary>
Public Class Scales
	Inherits CollectionBase

	''' <summary>
	''' Add accepts only Scale, so the cast in the indexer succeeds for every element added
	''' through it.
	''' </summary>
	Public Sub Add(ByVal pScale As Scale)
		List.Add(pScale)
	End Sub

	''' <summary>
	''' An index outside 0 to Count-1 is ignored without error; callers get no sign that nothing
	''' was removed.
	''' </summary>
	Public Sub Remove(ByVal iIndex As Integer)
		' Check to see if there is a widget at the supplied index.
		If iIndex <= Count - 1 And iIndex >= 0 Then
			' Call base class collection to remove the object
			List.RemoveAt(iIndex)
		End If
	End Sub

	''' <summary>
	''' Unlike Remove, an out-of-range index is not checked here and the underlying list throws.
	''' </summary>
	Default Public ReadOnly Property Items(ByVal iIndex As Integer) As Scale
		Get
			Return CType(List(iIndex), Scale)
		End Get
	End Property

End Class

''' <summary>
''' Represents a scale scoring method which is the type of scoring algorithm that will be applied to a scale. Examples would include 
''' summation of non-missing items, the mean of non-missing items, converted sum etc.
''' </summary>
''' <remarks></remarks>
Public Class ScaleScoringMethod

#Region "Properties"
	'''<summary>
	''' Provides a name or unique identifier for a scoring method
	'''</summary>
	Public Property MethodName As String
	'''<summary>
	''' Provides a unique integer identifier
	'''</summary>
	Public Property MethodID As Integer
	'''<summary>
	''' Provides a short note for display to the user
	'''</summary>
	Public Property ToolTip As String
	'''<summary>
	'''Indicates whether this method is visible in the UI.
	'''</summary>
	Public Property IsVisible As Boolean
#End Region

End Class

''' <summary>
''' Represents a collection of ScaleScoringMethod objects
''' </summary>
''' <remarks></remarks>
Public Class ScaleScoringMethods
	Inherits CollectionBase

	Public Sub Add(ByVal pScaleScoringMethod As ScaleScoringMethod)
		List.Add(pScaleScoringMethod)
	End Sub

	''' <summary>
	''' Same silent bounds rule as Scales.Remove: an invalid index leaves the collection
	''' unchanged.
	''' </summary>
	Public Sub Remove(ByVal iIndex As Integer)
		'Check to see if there is a scoring method at the supplied index
		If iIndex <= Count - 1 And iIndex >= 0 Then
			'Call base class collection to remove the object
			List.RemoveAt(iIndex)
		End If
	End Sub

	''' <summary>
	''' An out-of-range index throws from the underlying list rather than returning Nothing.
	''' </summary>
	Default Public ReadOnly Property Items(ByVal iIndex As Integer) As ScaleScoringMethod
		Get
			Return CType(List(iIndex), ScaleScoringMethod)
		End Get
	End Property
End Class
