Imports System.Collections.Specialized
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Xunit

''' <summary>
''' 003's product, part, assembly and document-tree APIs and the product revision's unique key, run
''' through the server stand-in's start (SPFStart.modStart.Run): the test writes the data and request
''' files, the start loads the data into a new store and runs the requests, the test reads the replies.
''' Product IDs differ between tests: the project keeps each product revision's unique key reserved
''' in the process for 10 seconds (UniqueKeyUtilities), whatever the store.
''' </summary>
Public Class Api003ProductTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "Api003ProductTests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(mstrFolder, True)
        Catch ex As IOException
        End Try
    End Sub

#Region "Helpers"

    ''' <summary>Writes a data file of the items given; with pblnBase the top configuration and the login user anna come first.</summary>
    Private Function WriteData(ByVal pblnBase As Boolean, ByVal ParamArray parrItems As String()) As String
        Dim strFile As String = Path.Combine(mstrFolder, "data" & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Container>" & If(pblnBase,
            Obj("SPFConfiguration", "CF_ConfigurationTop", "") &
            Obj("SPFLoginUser", "USR_anna", "", "<ISPFLoginUser SPFLoginName=""anna""/><IMMSOrg MMSOrgID=""ORG1""/>"), "") &
            String.Join("", parrItems) & "</Container>")
        Return strFile
    End Function

    ''' <summary>Writes the request file of the API with the query's elements given.</summary>
    Private Function WriteRequest(ByVal pstrApi As String, ByVal pstrElements As String) As String
        Dim strFile As String = Path.Combine(mstrFolder, pstrApi & Guid.NewGuid().ToString("N").Substring(0, 6) & ".xml")
        File.WriteAllText(strFile, "<Query API=""" & pstrApi & """>" & pstrElements & "</Query>")
        Return strFile
    End Function

    ''' <summary>Runs the start on the test's store with the arguments; returns what it printed.</summary>
    Private Function RunStart(ByVal pintFailures As Integer, ByVal ParamArray parrArguments As String()) As String
        Dim colSettings As NameValueCollection = StartSettings(mstrFolder)
        Using objOut As New StringWriter()
            Dim intExit As Integer = SPFStart.modStart.Run(parrArguments, colSettings, objOut)
            Assert.True(intExit = pintFailures, "Exit code " & intExit & ":" & Environment.NewLine & objOut.ToString())
            Return objOut.ToString()
        End Using
    End Function

    ''' <summary>What the start printed for the request file: the XML after its "== file" line.</summary>
    Private Shared Function ReplyOf(ByVal pstrOutput As String, ByVal pstrRequestFile As String) As XmlElement
        Dim intStart As Integer = pstrOutput.IndexOf("== " & pstrRequestFile, StringComparison.Ordinal)
        Assert.True(intStart >= 0, "No reply of " & pstrRequestFile & " in:" & Environment.NewLine & pstrOutput)
        intStart = pstrOutput.IndexOf(ControlChars.Lf, intStart) + 1
        Dim intEnd As Integer = pstrOutput.IndexOf(ControlChars.Lf & "== ", intStart, StringComparison.Ordinal)
        Dim objDocument As New XmlDocument()
        objDocument.LoadXml(If(intEnd < 0, pstrOutput.Substring(intStart), pstrOutput.Substring(intStart, intEnd - intStart)))
        Return objDocument.DocumentElement
    End Function

    ''' <summary>A product revision (optional layers of a design revision) of the product ID and number.</summary>
    Private Shared Function Revision(ByVal pstrUID As String, ByVal pstrProductID As String, ByVal pstrNumber As String, Optional ByVal pstrName As String = "Bracket") As String
        Return "<SPFDesignDocRevision><IObject UID=""" & pstrUID & """ Name=""" & pstrName & """ Config=""CF_ConfigurationTop""/>" &
            "<IMMSExternalProductRevision ProductID=""" & pstrProductID & """ ProductRevisionRevision=""" & pstrNumber & """/></SPFDesignDocRevision>"
    End Function

#End Region

#Region "Unique keys"

    <Fact>
    Public Sub ProductRevisionWithANumberTakenIsRefusedWithTheCodesMessage()
        Dim strFirst As String = WriteData(True, Revision("R_UK1_A", "UK1", "A"))
        Dim strSecond As String = WriteData(False, Revision("R_UK1_A2", "UK1", "A"))
        Dim strOther As String = WriteData(False, Revision("R_UK2_A", "UK2", "A"))

        ' In one process the key is still reserved by the first create.
        Dim strOutput As String = RunStart(1, "-data", strFirst, "-data", strSecond)
        Assert.Contains("another revision with same number A has been created by another process", strOutput)

        ' Once the reservation has lapsed, the key is found in the store.
        Thread.Sleep(11000)
        strOutput = RunStart(1, "-data", strOther, "-data", strSecond)
        Assert.Contains("Loaded 1 objects and 0 relationships from " & strOther, strOutput)
        Assert.Contains("Unique Key is not unique for Product Revision Bracket, another revision with same number A exists in the database", strOutput)
    End Sub

#End Region

End Class
