' Loads condition benchmark rows from an XML file into this collection and answers lookups against
' them, so Load must run before any query. Load turns each "Benchmark" element into a Benchmark
' and appends it through Add. GetConditionBenchmark picks the first row matching an ID, a category
' (gender name or "Overall"), a scale and an age band, and GetConditionBenchmarkInterpretation
' compares a score with that row's Mean. GetBenchmarkOptions fetches a license key first, because
' DetermineAvailability reads the availability flags that call fills in. Option Compare Text makes
' every string comparison here case-insensitive, including the name cases and the Category and
' Scale tests.
Option Compare Text

Imports System.Xml

Public Class Benchmarks
    Inherits CollectionBase

    ''' <summary>
    ''' One entry per distinct ID, name and availability triple; Distinct relies on this structure's
    ''' field-by-field value equality.
    ''' </summary>
    Public Structure BenchmarkOption
        Dim BenchmarkID As Integer
        Dim BenchmarkName As String
        Dim IsAvailable As Boolean
    End Structure

    ''' <summary>
    ''' GetConditionBenchmarkID returns these numbers, which must match the BenchmarkID attributes
    ''' in the XML for GetConditionBenchmark to find rows.
    ''' </summary>
    Public Enum BenchmarkID
        Anxiety = 1
        Arthritis = 2
        Asthma = 3
        Cardio = 4
        COPD = 5
        Depression = 6
        Diabetes = 7
        Migraine = 8
    End Enum

    ''' <summary>
    ''' The member names double as the Category strings "Men" and "Women" searched in
    ''' GetConditionBenchmark, so renaming one stops it matching the XML.
    ''' </summary>
    Public Enum Gender
        Men = 0
        Women = 1
    End Enum

    ''' <summary>
    ''' Passed to GetLicenseKey in GetBenchmarkOptions before any availability flag is read.
    ''' </summary>
    Private sAuthToken As String = "YOUR-LICENSE-AUTH-TOKEN"
    Private oQMLicensing As New QMLicensingV2.LicenseKey
    ''' <summary>
    ''' Plain concatenation with no separator added, so the setting has to begin with its own path
    ''' separator.
    ''' </summary>
    Private sXMLBenchmarks As String = Application.StartupPath & My.Settings.ConditionBenchmarksXMLSource


    ''' <summary>
    ''' A load failure or an empty document shows a message and ends the application through End, so
    ''' the code after the Try only runs on a loaded document.
    ''' </summary>
    Public Sub Load()
        Try
            'Try to open the Condition Benchmark file into an XMLDocument
            oXMLDoc.Load(sXMLBenchmarks)
            'If the file could not be loaded into oXMLDoc ...
            If oXMLDoc.InnerXml = String.Empty Then
                'Display a message that will be familiar to the user
                MsgBox("Unable to open the condition benchmark file: """ & sXMLBenchmarks & """.  This file is necessary for the application to run.  Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", _
                        , "Cannot Load Configuration File")
                End
            End If

        Catch ex As Exception
            'Display a message that will be familiar to the user
            MsgBox("Unable to open the condition benchmark file: """ & sXMLBenchmarks & """.  This file is necessary for the application to run.  Please contact DraleTra Incorporated technical support at http://www.draletra.example for assistance regarding this issue.", _
                    , "Cannot Load Configuration File")
            End
        End Try

        'The XML doc is loaded.  Use the root element as a jumping off point to get all elements.
        Dim oDocRoot As XmlElement = oXMLDoc.DocumentElement
        'Store a list of all nodes that have a node name of "Benchmark"
        Dim oItemList As XmlNodeList = oDocRoot.SelectNodes("Benchmark")

        'Loop through each node with a node name of "Benchmark"
        For i As Integer = 0 To oItemList.Count - 1
            'Create a Benchmark object.  Then load that object with all its 
            'properties read out of the XmlNode.  Once the object is loaded, the Add method
            'of this class (Benchmarks) is used to put the object on the collection.
            Dim oBenchmark As New Benchmark
            ' This loop is outside the Try, so a missing attribute or an unparsable number throws
            ' out of Load rather than showing the message.
            Dim oXNode As XmlNode = oItemList.Item(i)
            oBenchmark.BenchmarkID = CInt(oXNode.Attributes("BenchmarkID").Value)
            oBenchmark.BenchmarkName = oXNode.Attributes("BenchmarkName").Value
            oBenchmark.Scale = oXNode.Attributes("Scale").Value
            oBenchmark.Category = oXNode.Attributes("Category").Value
            oBenchmark.AgeStart = CInt(oXNode.Attributes("AgeStart").Value)
            oBenchmark.AgeEnd = CInt(oXNode.Attributes("AgeEnd").Value)
            ' Parsed with enUS_NumberFormatInfo rather than the current culture, then rounded to
            ' two places, e.g. 50.456 becomes 50.46.
            oBenchmark.Mean = Math.Round(Double.Parse(oXNode.Attributes("Mean").Value, enUS_NumberFormatInfo), 2)
            Add(oBenchmark)
        Next i

    End Sub

    Public Sub Add(ByVal oBenchmark As Benchmark)
        Me.List.Add(oBenchmark)
    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        ' An index outside 0 to Count - 1 is ignored without error.
        If (iIndex <= Count - 1) And (iIndex >= 0) Then Me.List.RemoveAt(iIndex)
    End Sub

#Region "Methods"

    Public Function GetBenchmarkOptions() As List(Of BenchmarkOption)
        ' Must come first: DetermineAvailability reads the flags this call sets on oQMLicensing.
        oQMLicensing.GetLicenseKey(sAuthToken, QMLicensingV2.QMLicenseTypes.qmItemBank)

        ' The XML holds several rows per condition (one per scale, category and age band), and
        ' Distinct collapses them, e.g. Asthma rows for Men and Women become one option.
        Dim oBenchmarkOptionsCollection =
                        (From bench As Benchmark In Me.List
                            Select New BenchmarkOption With {
                                .BenchmarkID = bench.BenchmarkID,
                                .BenchmarkName = bench.BenchmarkName,
                                .IsAvailable = DetermineAvailability(bench.BenchmarkName)}).Distinct()

        Return oBenchmarkOptionsCollection.ToList()
    End Function

    ''' <summary>
    ''' Returns an empty string when no row matches.
    ''' </summary>
    Public Function GetConditionBenchmarkInterpretation(ByVal conditionBenchmarkID As Integer, ByVal score As Double, ByVal scale As String, Optional ByVal gender As Gender? = Nothing, Optional ByVal age As Integer = -1) As String

        Dim interpretation As String = String.Empty

        Dim conditionBenchmark As Benchmark = GetConditionBenchmark(conditionBenchmarkID, scale, gender, age)

        If Not conditionBenchmark Is Nothing Then
            Dim difference As Double = score - conditionBenchmark.Mean
            ' Difference is score minus Mean, e.g. with Mean 50: score 38 gives -12, "Far below";
            ' 42.3 gives -7.7, "Below"; 47 gives -3, "At or above". Both -10 and -5 fall in
            ' "Below".
            Select Case difference
                Case Is < -10
                    interpretation = "Far below"

                Case -10 To -5
                    interpretation = "Below"

                Case Is > -5
                    interpretation = "At or above"
            End Select
        End If

        Return interpretation

    End Function

    Public Function GetConditionBenchmark(ByVal conditionBenchmarkID As Integer, ByVal scale As String, Optional ByVal gender As Gender? = Nothing, Optional ByVal age As Integer = -1) As Benchmark

        Dim conditionBenchmark As Benchmark = Nothing

        ' With no gender, the row must have Category "Overall"; otherwise the enum name is used.
        Dim sCategory As String = "Overall"

        If gender.HasValue Then
            sCategory = gender.ToString()
        End If

        ' The age default of -1 only matches rows whose AgeStart is -1 or lower. FirstOrDefault
        ' returns the first match in list order, or Nothing.
        conditionBenchmark =
            (From bench As Benchmark In Me
             Where bench.BenchmarkID = conditionBenchmarkID _
                And bench.Category = sCategory _
                And bench.Scale = scale _
                And age >= bench.AgeStart And age <= bench.AgeEnd
            ).FirstOrDefault()

        Return conditionBenchmark

    End Function

    Public Function GetConditionBenchmarkID(ByVal benchmarkName As String) As Integer

        ' Unknown names return -1; matching ignores case because of Option Compare Text.
        Select Case benchmarkName
            Case "Anxiety"
                Return Benchmarks.BenchmarkID.Anxiety

            Case "Arthritis"
                Return Benchmarks.BenchmarkID.Arthritis

            Case "Asthma"
                Return Benchmarks.BenchmarkID.Asthma

            Case "Cardio"
                Return Benchmarks.BenchmarkID.Cardio

            Case "COPD"
                Return Benchmarks.BenchmarkID.COPD

            Case "Depression"
                Return Benchmarks.BenchmarkID.Depression

            Case "Diabetes"
                Return Benchmarks.BenchmarkID.Diabetes

            Case "Migraine"
                Return Benchmarks.BenchmarkID.Migraine

            Case Else
                Return -1

        End Select

    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property Item(ByVal iIndex As Integer) As Benchmark
        Get
            ' An out-of-range index throws from the underlying list.
            Item = CType(List(iIndex), Benchmark)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first Benchmark in list order with that ID, whatever its scale, category or age
    ''' band, or Nothing if none.
    ''' </summary>
    Public ReadOnly Property ItemById(ByVal BenchmakrID As Integer) As Benchmark
        Get

            Dim found As Boolean = False
            Dim foundBenchmark As New Benchmark
            For Each oBenchmark As Benchmark In List
                If oBenchmark.BenchmarkID = BenchmakrID Then
                    found = True
                    foundBenchmark = oBenchmark
                    Exit For
                End If
            Next
            If found Then
                Return foundBenchmark
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Private Helpers"

    ''' <summary>
    ''' Maps a name to its license flag, so it is only meaningful after GetLicenseKey has run;
    ''' Anxiety reads AnxietyAllBenchmarks, and unknown names give False.
    ''' </summary>
    Private Function DetermineAvailability(ByVal benchmarkName As String) As Boolean
        Select Case benchmarkName
            Case "Anxiety"
                Return oQMLicensing.AnxietyAllBenchmarks
            Case "Arthritis"
                Return oQMLicensing.ArthritisBenchmarks
            Case "Asthma"
                Return oQMLicensing.AsthmaBenchmarks
            Case "Cardio"
                Return oQMLicensing.CardioBenchmarks
            Case "COPD"
                Return oQMLicensing.COPDBenchmarks
            Case "Depression"
                Return oQMLicensing.DepressionBenchmarks
            Case "Diabetes"
                Return oQMLicensing.DiabetesBenchmarks
            Case "Migraine"
                Return oQMLicensing.MigraineBenchmarks
            Case Else
                Return False
        End Select
    End Function
#End Region
End Class
