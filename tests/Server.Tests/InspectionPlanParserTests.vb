Imports RENVATEC.InspectionPlan
Imports Xunit

''' <summary>
''' The XML inspection-plan parser of 003, as MMSInspectionPlanUtilities calls it.
''' </summary>
Public Class InspectionPlanParserTests

    ''' <summary>
    ''' Writes a complete plan with a fixed header (CAD-7, mm, Acme) and puts the given fragment
    ''' inside planList, so each test supplies only the items it checks.
    ''' </summary>
    Private Shared Function WritePlan(pstrPlanList As String) As String
        ' The "N" format gives 32 hex digits without hyphens, so every call gets its own file in
        ' the temp folder.
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "plan-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(strFile,
            "<inspectionPlan><planHeader>" &
            "<cadInfo id=""CAD-7"" name=""bracket.prt"" rev=""B""/>" &
            "<inspectionPlanInfo name=""Bracket plan"" revision=""2"" units=""mm""/>" &
            "<planInfo application=""Planner"" vendor=""Acme"" version=""5.1""/>" &
            "<planCreator name=""anna""/><partName value=""Bracket""/>" &
            "</planHeader><planList>" & pstrPlanList & "</planList></inspectionPlan>")
        Return strFile
    End Function

    <Fact>
    Public Sub ReadsHeaderFeaturesDatumsAndDimensions()
        Dim strFile As String = WritePlan(
            "<comment>check first</comment>" &
            "<feature type=""circle"" id=""CIR1""><guid value=""F-1""/><point x=""1"" y=""2"" z=""3""/>" &
            "<vector i=""0"" j=""0"" k=""1""/><diameter value=""12.5""/></feature>" &
            "<feature type=""freeformscan"" id=""SCN1""><point x=""4"" y=""5"" z=""6""/><vector i=""1"" j=""0"" k=""0""/>" &
            "<point x=""7"" y=""8"" z=""9""/><vector i=""0"" j=""1"" k=""0""/></feature>" &
            "<feature type=""sphere"" id=""SPH1""><diameter value=""20""/><Angle type=""start"" value=""10""/><Angle type=""end"" value=""80""/></feature>" &
            "<datum name=""A"" featureId=""CIR1""><guid value=""D-1""/></datum>" &
            "<dimension type=""position"" id=""POS1""><guid value=""T-1""/><featureId value=""CIR1""/>" &
            "<PTol value=""0.05""/><MTol value=""0""/><datumReference name=""A""/><datumReference name=""B""/>" &
            "<datumReference name=""C""><materialModifier value=""MMC""/></datumReference></dimension>")

        ' Parses the whole file in one call; features, datums and dimensions come back in document
        ' order, which the index-based asserts below depend on.
        Dim objPlan As MMSPlannerContainer = New MMSPlannerXMLParser(strFile).MMSPlannerReadFile()

        Assert.Equal("CAD-7", objPlan.PlannerHeader.CadInfo_id)
        Assert.Equal("bracket.prt", objPlan.PlannerHeader.CadInfo_name)
        Assert.Equal("mm", objPlan.PlannerHeader.InspectionPlanInfo_units)
        Assert.Equal("Acme", objPlan.PlannerHeader.PlanInfo_vendor)
        Assert.Equal({"check first"}, objPlan.PlannerComments)

        Dim objCircle As MMSFeature = objPlan.Features(0)
        Assert.Equal("CIR1", objCircle.Label)
        Assert.Equal("F-1", objCircle.FeatureUID)
        ' Coordinates keep the text written in the file, so the assert compares the string "3",
        ' not a number.
        Assert.Equal("3", objCircle.Point1.Z)
        Assert.Equal("12.5", objCircle.CIRCLE.Diameter)
        ' Each point is joined with the vector after it as x,y,z,i,j,k, and the pairs are
        ' separated by a semicolon: (4,5,6)+(1,0,0), then (7,8,9)+(0,1,0).
        Assert.Equal("4,5,6,1,0,0;7,8,9,0,1,0", objPlan.Features(1).SCAN.ScanPointsString())
        ' Angles spelt with a capital are read as well.
        Assert.Equal("10/80", objPlan.Features(2).SPHERE.AngleStart & "/" & objPlan.Features(2).SPHERE.AngleEnd)

        Assert.Equal("A", objPlan.Datums(0).Name)
        Assert.Equal("CIR1", objPlan.Datums(0).FeatureLabel)
        Assert.Equal("D-1", objPlan.Datums(0).DatumUID)

        ' The plan holds one dimension element, so this fails if the datum or any feature were
        ' also read as a dimension.
        Dim objPosition As MMSDimension = Assert.Single(objPlan.Dimensions)
        Assert.Equal("T-1", objPosition.DimensionUID)
        Assert.Equal("0.05", objPosition.plus_tol)
        Assert.Equal("CIR1", objPosition.FeatureId1)
        ' Datum references fill slots 1 to 3 in the order they appear, so the second one, B, lands
        ' in DatumReference2.
        Assert.Equal("B", objPosition.ARITY.DatumReference2.DatumName)
        Assert.Equal("C", objPosition.ARITY.DatumReference3.DatumName)
        ' The modifier nested inside the third reference is read onto that reference only.
        Assert.Equal("MMC", objPosition.ARITY.DatumReference3.MaterialModifier)
    End Sub

    <Fact>
    Public Sub PointWithoutACoordinateLeavesItEmpty()
        ' The y attribute is spelt with a capital and z is left out, testing both cases on one
        ' point.
        Dim strFile As String = WritePlan("<feature type=""surfacePoint"" id=""P1""><point x=""1"" Y=""2""/></feature>")

        Dim objPoint As MMSFeaturePoint = New MMSPlannerXMLParser(strFile).MMSPlannerReadFile().Features(0).Point1

        ' Y is read despite its capital; the missing Z adds nothing, so the joined text ends with
        ' a slash.
        Assert.Equal("1/2/", objPoint.X & "/" & objPoint.Y & "/" & objPoint.Z)
    End Sub

End Class
