' Reads a line-oriented inspection plan text file into one MMSPlannerContainer. The constructor
' checks that the file exists and creates the container. MMSPlannerReadFile takes each line's
' command word before the first slash and hands the rest to a per-command reader, which splits it
' on commas and copies fields by position into feature, dimension, datum, override or workplane
' objects that are appended to the container's lists. Small helpers unwrap tagged values such as
' UID(...), C(...), TOL(...) and PNT(...). Container and end flag are fields, so reading twice on
' one instance appends to the same lists; a plan lacking ENDIP fails only after full parsing.
Namespace RENVATEC.InspectionPlan
Public Class MMSPlannerIPParser
    Implements IMMSPlannerParser

    ''' <summary>
    ''' Shared result of all readers: created once in the constructor, filled in place by the Cases
    ''' in MMSPlannerReadFile and by MMSPlannerReadPCDIP, and returned as the same object.
    ''' </summary>
    Private mobjPCDIPContainer As MMSPlannerContainer = Nothing
    ''' <summary>
    ''' Path given to the constructor; its existence is checked there and the file is read in full
    ''' by MMSPlannerReadFile.
    ''' </summary>
    Private mstrFileName As String
    ''' <summary>
    ''' Set to True only by an ENDIP line; MMSPlannerReadFile throws after its loop if it is still
    ''' False. Nothing resets it, so once set it stays set for later reads on this instance.
    ''' </summary>
    Private mbPlannerFileEnd As Boolean = False

    ''' <summary>
    ''' The existence check runs before the container is built, so a missing path throws and no
    ''' container is created. The container receives the same path.
    ''' </summary>
    Public Sub New(ByVal pstrFileName As String)
        mstrFileName = pstrFileName
        If Not System.IO.File.Exists(mstrFileName) Then
            Throw New Exception("Inspection plan file doesn't exist: " & mstrFileName)
        End If
        mobjPCDIPContainer = New MMSPlannerContainer(pstrFileName)
    End Sub

    ''' <summary>
    ''' Loads all lines at once and handles them in file order. For each line the command is the
    ''' text before the first slash and the value is the text after it, so "UNITS/MM;" gives command
    ''' "UNITS" and value "MM;". The Select dispatches on the upper-cased command, so matching
    ''' ignores case, while the command in its original case is passed on to MMSPlannerReadFCF.
    ''' </summary>
    Public Function MMSPlannerReadFile() As MMSPlannerContainer Implements IMMSPlannerParser.MMSPlannerReadFile
        Try
            Dim allLines() As String
            Dim lineIndex As Integer = 0
            allLines = System.IO.File.ReadAllLines(mstrFileName)
            ' lineIndex is also advanced inside the STARTALIGN case, and the For loop continues
            ' from wherever that case leaves it.
            For lineIndex = 0 To allLines.Length - 1
                Dim sLine = allLines(lineIndex)
                Dim command As String = MMSPlannerGetCommand(sLine)
                ' The +1 skips the slash. For a line without a slash such as "ENDIP;", the command
                ' is "ENDIP" (5 characters) and Substring(6) on the 6-character line gives an
                ' empty value.
                Dim commandValue As String = sLine.Substring(command.Length + 1)
                ' Commands with no Case here are skipped once the command and value have been
                ' split.
                Select Case command.ToUpper
                    ' Lines are consumed until one whose command is ENDALIGN, or until the last
                    ' line, so the For loop resumes after the alignment block and nothing inside
                    ' it is parsed.
                    Case "STARTALIGN" 'assume for now, no datum needed
                        Do
                            lineIndex = lineIndex + 1
                            sLine = allLines(lineIndex)
                            command = MMSPlannerGetCommand(sLine)
                        Loop Until command.ToUpper = "ENDALIGN" OrElse lineIndex = allLines.Length - 1
                    Case "ANGLE"
                        Dim ANGLE As MMSDimension = MMSPlannerReadANGLE(commandValue)
                        ' Each list on the container is created the first time a record of its
                        ' kind arrives, so a plan with no records of a kind leaves that list as
                        ' Nothing rather than empty, and consumers see Nothing for the kinds the
                        ' plan lacks.
                        If mobjPCDIPContainer.Dimensions Is Nothing Then
                            mobjPCDIPContainer.Dimensions = New List(Of MMSDimension)
                        End If
                        mobjPCDIPContainer.Dimensions.Add(ANGLE)
                    ' CFEAT, FEAT, GENCFEAT and SCAN records all go into the single Features list
                    ' in file order, told apart only by the fields each reader fills.
                    Case "CFEAT"
                        Dim CFEAT As MMSFeature = MMSPlannerReadCFEAT(commandValue)
                        If mobjPCDIPContainer.Features Is Nothing Then
                            mobjPCDIPContainer.Features = New List(Of MMSFeature)
                        End If
                        mobjPCDIPContainer.Features.Add(CFEAT)
                    ' Datum definitions get their own list; the DAT(...) references inside FCF
                    ' records are parsed separately into the tolerance objects.
                    Case "DATUM"
                        Dim DATUM As MMSDatum = MMSPlannerReadDATUM(commandValue)
                        If mobjPCDIPContainer.Datums Is Nothing Then
                            mobjPCDIPContainer.Datums = New List(Of MMSDatum)
                        End If
                        mobjPCDIPContainer.Datums.Add(DATUM)
                    ' ANGLE, DISTANCE and LOCATION share the Dimensions list, while FCF and CFCF
                    ' records go to Dimensions_IP.
                    Case "DISTANCE"
                        Dim DISTANCE As MMSDimension = MMSPlannerReadDISTANCE(commandValue)
                        If mobjPCDIPContainer.Dimensions Is Nothing Then
                            mobjPCDIPContainer.Dimensions = New List(Of MMSDimension)
                        End If
                        mobjPCDIPContainer.Dimensions.Add(DISTANCE)
                    ' ENDIP only raises the flag; lines after it are still read and dispatched.
                    Case "ENDIP"
                        mbPlannerFileEnd = True
                    Case "FEAT"
                        Dim Feature As MMSFeature = MMSPlannerReadFEATURE(commandValue)
                        If mobjPCDIPContainer.Features Is Nothing Then
                            mobjPCDIPContainer.Features = New List(Of MMSFeature)
                        End If
                        mobjPCDIPContainer.Features.Add(Feature)
                    ' The raw command, FCF or CFCF in its original case, is passed so that it
                    ' becomes the type of the resulting MMSDimension_IP.
                    Case "FCF", "CFCF" 'CFCF is for Do loop 9, enhanced DMS
                        Dim FCF_DIM As MMSDimension_IP = MMSPlannerReadFCF(command, commandValue)
                        If mobjPCDIPContainer.Dimensions_IP Is Nothing Then
                            mobjPCDIPContainer.Dimensions_IP = New List(Of MMSDimension_IP)
                        End If
                        mobjPCDIPContainer.Dimensions_IP.Add(FCF_DIM)
                    Case "GENCFEAT"
                        Dim GENCFEATURE As MMSFeature = MMSPlannerReadGENCFEAT(commandValue)
                        If mobjPCDIPContainer.Features Is Nothing Then
                            mobjPCDIPContainer.Features = New List(Of MMSFeature)
                        End If
                        mobjPCDIPContainer.Features.Add(GENCFEATURE)
                    Case "LOCATION"
                        Dim LOCATION As MMSDimension = MMSPlannerReadLOCATION(commandValue)
                        If mobjPCDIPContainer.Dimensions Is Nothing Then
                            mobjPCDIPContainer.Dimensions = New List(Of MMSDimension)
                        End If
                        mobjPCDIPContainer.Dimensions.Add(LOCATION)
                    Case "OVERRIDE"
                        Dim OVERRIDE As MMSPlanner_OVERRIDE = MMSPlannerReadOVERRIDE(commandValue)
                        If mobjPCDIPContainer.OVERRIDEList Is Nothing Then
                            mobjPCDIPContainer.OVERRIDEList = New List(Of MMSPlanner_OVERRIDE)
                        End If
                        mobjPCDIPContainer.OVERRIDEList.Add(OVERRIDE)
                    ' PCDIP writes header fields and the container UID directly; the returned
                    ' container is not used here.
                    Case "PCDIP"
                        MMSPlannerReadPCDIP(commandValue)
                    Case "SCAN"
                        Dim SCAN As MMSFeature = MMSPlannerReadSCAN(commandValue)
                        If mobjPCDIPContainer.Features Is Nothing Then
                            mobjPCDIPContainer.Features = New List(Of MMSFeature)
                        End If
                        mobjPCDIPContainer.Features.Add(SCAN)
                    ' The header may already exist from a PCDIP line or be created here, so either
                    ' order of the two lines works. Every semicolon is removed from the units
                    ' value.
                    Case "UNITS"
                        If mobjPCDIPContainer.PlannerHeader Is Nothing Then
                            mobjPCDIPContainer.PlannerHeader = New MMSPlannerPlanHeader
                        End If
                        mobjPCDIPContainer.PlannerHeader.InspectionPlanInfo_units = commandValue.Replace(";", "")
                    Case "WORKPLANE"
                        ' Workplanes are kept in order of appearance, so a later WORKPLANE line
                        ' follows earlier ones in WORKPLANEList.
                        Dim WORKPLANE As MMSPlanner_WORKPLANE = MMSPlannerReadWORKPLANE(commandValue)
                        If mobjPCDIPContainer.WORKPLANEList Is Nothing Then
                            mobjPCDIPContainer.WORKPLANEList = New List(Of MMSPlanner_WORKPLANE)
                        End If
                        mobjPCDIPContainer.WORKPLANEList.Add(WORKPLANE)
                End Select
            Next
            ' Checked only after the loop, so a file without ENDIP still has all its lines parsed
            ' into the container before the exception is raised.
            If Not mbPlannerFileEnd Then
                Throw New Exception("IP file is not ended properly, file: " & mstrFileName)
            End If
        Catch ex As Exception
            ' Any exception from a reader, for instance an index past the end of a short comma
            ' list, leaves this method here and no container is returned.
            Throw ex
        End Try
        Return mobjPCDIPContainer
    End Function

    ''' <summary>
    ''' Returns the text before the first slash. With no slash the whole line is the command, with
    ''' every semicolon removed when the line ends in one: "ENDIP;" gives "ENDIP", and
    ''' "FEAT/POINT,..." gives "FEAT".
    ''' </summary>
    Private Function MMSPlannerGetCommand(ByVal pstrLine As String) As String
        Dim dividerPos As Integer
        dividerPos = pstrLine.IndexOf("/")
        If dividerPos < 0 Then
            'some commands doesn't have value
            If pstrLine.EndsWith(";") Then
                Return pstrLine.Replace(";", "")
            Else
                Return pstrLine
            End If
        Else
            Return pstrLine.Substring(0, dividerPos)
        End If
    End Function

    ''' <summary>
    ''' Returns the text between the first "(" and the first ")" after trimming, but only when the
    ''' trimmed text starts with "UID("; anything else gives the empty string. " UID( 42 );" gives
    ''' "42", while "C(7)" gives "". Because the cut stops at the first ")", a trailing ";" or later
    ''' text is ignored, which lets callers pass the rest of a line.
    ''' </summary>
    Private Function MMSPlannerGetUIDValue(ByVal pstrUIDValue As String) As String
        Dim sUID As String
        sUID = pstrUIDValue.Trim
        Dim bracketPos1 As Integer
        Dim bracketPos2 As Integer
        bracketPos1 = sUID.IndexOf("(")
        bracketPos2 = sUID.IndexOf(")")
        If sUID.StartsWith("UID(") AndAlso bracketPos1 > 0 AndAlso bracketPos2 > 0 Then
            sUID = sUID.Substring(bracketPos1 + 1, bracketPos2 - bracketPos1 - 1)
            Return sUID.Trim
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same extraction as MMSPlannerGetUIDValue but for the "C(" prefix: " C(abc)" gives "abc", and
    ''' text not starting with "C(" after trimming gives the empty string.
    ''' </summary>
    Private Function MMSPlannerGetCADPointerValue(ByVal pstrCADPointer As String) As String
        Dim sCADPointer As String
        sCADPointer = pstrCADPointer.Trim
        Dim bracketPos1 As Integer
        Dim bracketPos2 As Integer
        bracketPos1 = sCADPointer.IndexOf("(")
        bracketPos2 = sCADPointer.IndexOf(")")
        If sCADPointer.StartsWith("C(") AndAlso bracketPos1 > 0 AndAlso bracketPos2 > 0 Then
            sCADPointer = sCADPointer.Substring(bracketPos1 + 1, bracketPos2 - bracketPos1 - 1)
            Return sCADPointer.Trim
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Expects at least three comma fields: plan name, revision and a UID element. For
    ''' "P1,2,UID(9);" the name is "P1", the revision "2" and the container UID "9". Fewer fields
    ''' raise an index error that MMSPlannerReadFile passes on.
    ''' </summary>
    Private Function MMSPlannerReadPCDIP(ByVal pstrLine As String) As MMSPlannerContainer
        Try
            Dim contents() As String = pstrLine.Split(",")
            If mobjPCDIPContainer.PlannerHeader Is Nothing Then
                mobjPCDIPContainer.PlannerHeader = New MMSPlannerPlanHeader
            End If
            mobjPCDIPContainer.PlannerHeader.InspectionPlanInfo_name = contents(0)
            mobjPCDIPContainer.PlannerHeader.InspectionPlanInfo_revision = contents(1)
            mobjPCDIPContainer.UID = MMSPlannerGetUIDValue(contents(2))
        Catch ex As Exception
            Throw ex
        End Try
        Return mobjPCDIPContainer
    End Function

    ''' <summary>
    ''' Maps seven comma fields by position: label, plus tolerance, minus tolerance, angle type,
    ''' first feature id, relationship and UID. The feature id sits between type and relationship in
    ''' the text but is stored on the dimension itself, not on its ANGLE part. A record with fewer
    ''' than seven fields throws.
    ''' </summary>
    Private Function MMSPlannerReadANGLE(ByVal pstrLine As String) As MMSDimension
        Dim objANGLE As MMSDimension = Nothing
        Try
            objANGLE = New MMSDimension
            objANGLE.DimensionType = "ANGLE"
            Dim contents() As String = pstrLine.Split(",")
            objANGLE.Label = contents(0)
            objANGLE.plus_tol = contents(1)
            objANGLE.minus_tol = contents(2)
            objANGLE.ANGLE = New MMSDimension_ANGLE
            objANGLE.ANGLE.type = contents(3)
            objANGLE.FeatureId1 = contents(4)
            objANGLE.ANGLE.Relationship = contents(5)
            objANGLE.UID = MMSPlannerGetUIDValue(contents(6))
        Catch ex As Exception
            Throw ex
        End Try
        Return objANGLE
    End Function

    ''' <summary>
    ''' Field 0 is the type and field 1 the label; field 2 is not read. From field 3 on, names are
    ''' collected into FEATURESET until an element starting with LINE_DIM(, OFFSETS(, Point1( or
    ''' UID(. The UID is found by searching the whole line rather than by index. For
    ''' "T,L,x,A,B,UID(7);" FEATURESET holds A and B and the UID is "7".
    ''' </summary>
    Private Function MMSPlannerReadCFEAT(ByVal pstrLine As String) As MMSFeature
        Dim FEATURE As MMSFeature = New MMSFeature
        Try
            Dim contents() As String = pstrLine.Split(",")
            FEATURE.Type = contents(0)
            FEATURE.Label = contents(1)
            Dim indexFEATURESET As Integer = 3
            Dim indexUID As Integer = 0
            Dim iFEATURECount As Integer = 0
            FEATURE.FEATURESET = New List(Of String)
            For indexFEATURESET = 3 To contents.Length - 1
                If Not contents(indexFEATURESET).StartsWith("LINE_DIM(") AndAlso Not contents(indexFEATURESET).StartsWith("OFFSETS(") AndAlso Not contents(indexFEATURESET).StartsWith("Point1(") AndAlso Not contents(indexFEATURESET).StartsWith("UID(") Then
                    FEATURE.FEATURESET.Add(contents(indexFEATURESET))
                Else
                    Exit For
                End If
            Next
            indexUID = pstrLine.IndexOf("UID(")
            If indexUID > 0 Then
                FEATURE.UID = MMSPlannerGetUIDValue(pstrLine.Substring(indexUID))
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return FEATURE
    End Function

    ''' <summary>
    ''' Field 0 is the feature label. Field 1 holds the datum name after its first four characters,
    ''' up to the first ")", so "DAT(A)" yields "A". A third field, when present, is read as the
    ''' UID.
    ''' </summary>
    Private Function MMSPlannerReadDATUM(ByVal pstrLine As String) As MMSDatum
        Dim DATUM As MMSDatum = New MMSDatum
        Try
            Dim contents() As String = pstrLine.Split(",")
            DATUM.FeatureLabel = contents(0)
            Dim pos As Integer = contents(1).IndexOf(")")
            DATUM.Name = contents(1).Substring(4, pos - 4)
            If contents.Length > 2 Then
                DATUM.UID = MMSPlannerGetUIDValue(contents(2))
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return DATUM
    End Function

    ''' <summary>
    ''' Fields 0 to 6 are fixed: label, plus and minus tolerance, radius type, distance type,
    ''' relationship and first feature. The rest is told apart by prefix: field 7 is the UID or a
    ''' second feature; after a second feature, field 8 is a UID, an axis name (X_AXIS, Y_AXIS or
    ''' Z_AXIS) or a third feature, and field 9 may then hold the UID. For
    ''' "...,F1,F2,Y_AXIS,UID(5);" the features are F1 and F2, the axis Y_AXIS and the UID "5".
    ''' </summary>
    Private Function MMSPlannerReadDISTANCE(ByVal pstrLine As String) As MMSDimension
        Dim objDISTANCE As MMSDimension = New MMSDimension
        Try
            Dim contents() As String = pstrLine.Split(",")
            objDISTANCE.Label = contents(0)
            objDISTANCE.plus_tol = contents(1)
            objDISTANCE.minus_tol = contents(2)
            objDISTANCE.DISTANCE = New MMSDimension_DISTANCE
            objDISTANCE.DISTANCE.RadiusType = contents(3)
            objDISTANCE.DISTANCE.type = contents(4)
            objDISTANCE.DISTANCE.Relationship = contents(5)
            objDISTANCE.FeatureId1 = contents(6)
            If contents.Length > 7 AndAlso contents(7).StartsWith("UID(") Then
                objDISTANCE.UID = MMSPlannerGetUIDValue(contents(7))
            Else
                objDISTANCE.FeatureId2 = contents(7)
                If contents.Length > 8 Then
                    If contents(8).StartsWith("UID(") Then
                        objDISTANCE.UID = MMSPlannerGetUIDValue(contents(8))
                    ElseIf contents(8) = "X_AXIS" OrElse contents(8) = "Y_AXIS" OrElse contents(8) = "Z_AXIS" Then
                        objDISTANCE.DISTANCE.Axis = contents(8)
                        If contents.Length > 9 AndAlso contents(9).StartsWith("UID(") Then
                            objDISTANCE.UID = MMSPlannerGetUIDValue(contents(9))
                        End If
                    Else
                        objDISTANCE.FeatureId3 = contents(8)
                        If contents.Length > 9 AndAlso contents(9).StartsWith("UID(") Then
                            objDISTANCE.UID = MMSPlannerGetUIDValue(contents(9))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return objDISTANCE
    End Function

    ''' <summary>
    ''' Type and label come from fields 0 and 1; the rest depends on the upper-cased type. Point1
    ''' and Vector1 are filled in each listed case without being created here, while Point2,
    ''' Vector2, Vector3 and each shape detail object are created inside their case. Most cases end
    ''' with optional trailing elements in a fixed order, INNER/OUTER, then C(...), then UID(...),
    ''' each consumed only when its prefix matches.
    ''' </summary>
    Private Function MMSPlannerReadFEATURE(ByVal pstrLine As String) As MMSFeature
        Dim objFEATURE As MMSFeature = New MMSFeature
        Try
            Dim contents() As String = pstrLine.Split(",")
            objFEATURE.Type = contents(0)
            objFEATURE.Label = contents(1)
            'average of about 45 lines of code per feature type if save common elements in common objects
            'average of about 50 lines of code per feature type if save common elements in common object and elements needed in Do loops in another Do loop block
            Select Case contents(0).ToUpper
                ' Point at fields 2 to 4, vector at 5 to 7. Unlike the other cases, the tail is
                ' scanned element by element: a C( element anywhere sets the CAD pointer, and the
                ' first UID( element sets the UID and ends the scan, so elements after it are
                ' ignored.
                Case "POINT"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    For indexContents As Integer = 8 To contents.Length - 1
                        If contents(indexContents).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(indexContents))
                        ElseIf contents(indexContents).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(indexContents))
                            Exit For
                        End If
                    Next
                ' Adds a second vector in fields 8 to 10. Field 11, if present, is either a C(...)
                ' followed by an optional UID in field 12, or the UID itself.
                Case "EDGEPOINT"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.Vector2 = New MMSFeatureVector
                    objFEATURE.Vector2.I = contents(8)
                    objFEATURE.Vector2.J = contents(9)
                    objFEATURE.Vector2.K = contents(10)
                    If contents.Length > 11 Then
                        If contents(11).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(11))
                            If contents.Length > 12 AndAlso contents(12).StartsWith("UID(") Then
                                objFEATURE.UID = MMSPlannerGetUIDValue(contents(12))
                            End If
                        ElseIf contents(11).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(11))
                        End If
                    End If
                ' The second point sits in fields 5 to 7, which pushes Vector1 to fields 8 to 10;
                ' the optional tail starts at field 11 as for EDGEPOINT.
                Case "LINE"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Point2 = New MMSFeaturePoint
                    objFEATURE.Point2.X = contents(5)
                    objFEATURE.Point2.Y = contents(6)
                    objFEATURE.Point2.Z = contents(7)
                    objFEATURE.Vector1.I = contents(8)
                    objFEATURE.Vector1.J = contents(9)
                    objFEATURE.Vector1.K = contents(10)
                    If contents.Length > 11 Then
                        If contents(11).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(11))
                            If contents.Length > 12 AndAlso contents(12).StartsWith("UID(") Then
                                objFEATURE.UID = MMSPlannerGetUIDValue(contents(12))
                            End If
                        ElseIf contents(11).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(11))
                        End If
                    End If
                ' After a C(...) in field 8, field 9 is passed to MMSPlannerGetUIDValue without a
                ' prefix test; that helper returns the empty string when it is not a UID element.
                Case "PLANE"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    If contents.Length > 8 Then
                        If contents(8).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(8))
                            If contents.Length > 9 Then
                                objFEATURE.UID = MMSPlannerGetUIDValue(contents(9))
                            End If
                        ElseIf contents(8).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(8))
                        End If
                    End If
                ' Diameter is field 8 and the optional tail starts at 9; nextIndex moves past each
                ' element that matched. For "CIRCLE,C1,x,y,z,i,j,k,10,INNER,UID(3);" IN_OUT is
                ' INNER, field 10 is not C( so the pointer stays unset, and the UID at field 10
                ' gives "3".
                Case "CIRCLE"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.CIRCLE = New MMSFeatureCircle
                    objFEATURE.CIRCLE.Diameter = contents(8)
                    Dim nextIndex As Integer = 9
                    If contents.Length > nextIndex Then
                        ' The INNER/OUTER test ignores case, but the value is stored as written.
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.CIRCLE.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Diameter at field 8 and length at 9, so the optional INNER/OUTER, C( and UID(
                ' tail starts at 10.
                Case "CYLINDER"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.CYLINDER = New MMSFeatureCylinder
                    objFEATURE.CYLINDER.Diameter = contents(8)
                    objFEATURE.CYLINDER.Length = contents(9)
                    Dim nextIndex As Integer = 10
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.CYLINDER.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Same layout as CIRCLE: diameter at field 8, optional tail from 9.
                Case "SPHERE"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.SPHERE = New MMSFeatureSphere
                    objFEATURE.SPHERE.Diameter = contents(8)
                    Dim nextIndex As Integer = 9
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.SPHERE.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' The three slot types share one layout: second vector at 8 to 10, width at 11,
                ' length at 12, optional tail from 13. Type keeps the original slot name, since it
                ' is taken from field 0 before the Select.
                Case "SQSLOT", "RDSLOT", "NTSLOT"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.Vector2 = New MMSFeatureVector
                    objFEATURE.Vector2.I = contents(8)
                    objFEATURE.Vector2.J = contents(9)
                    objFEATURE.Vector2.K = contents(10)
                    objFEATURE.SLOT = New MMSFeatureSLOT
                    objFEATURE.SLOT.Width = contents(11)
                    objFEATURE.SLOT.Length = contents(12)
                    Dim nextIndex As Integer = 13
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.SLOT.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Minor diameter, major diameter and length occupy fields 8 to 10; the optional
                ' tail starts at 11.
                Case "CONE"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.CONE = New MMSFeatureCONE
                    objFEATURE.CONE.MINOR_DIAM = contents(8)
                    objFEATURE.CONE.MAJOR_DIAM = contents(9)
                    objFEATURE.CONE.LENGTH = contents(10)
                    Dim nextIndex As Integer = 11
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.CONE.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Second vector at 8 to 10 and two diameters at 11 and 12; optional tail from 13.
                Case "ELLIPSE"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.Vector2 = New MMSFeatureVector
                    objFEATURE.Vector2.I = contents(8)
                    objFEATURE.Vector2.J = contents(9)
                    objFEATURE.Vector2.K = contents(10)
                    objFEATURE.ELLIPSE = New MMSFeatureELLIPSE
                    objFEATURE.ELLIPSE.Diameter1 = contents(11)
                    objFEATURE.ELLIPSE.Diameter2 = contents(12)
                    Dim nextIndex As Integer = 13
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.ELLIPSE.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Both types carry three vectors in fields 5 to 13 and no INNER/OUTER element, so
                ' the tail at 14 only checks for C( and then UID(.
                Case "CORNERPOINT", "ANGLEPOINT"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.Vector2 = New MMSFeatureVector
                    objFEATURE.Vector2.I = contents(8)
                    objFEATURE.Vector2.J = contents(9)
                    objFEATURE.Vector2.K = contents(10)
                    objFEATURE.Vector3 = New MMSFeatureVector
                    objFEATURE.Vector3.I = contents(11)
                    objFEATURE.Vector3.J = contents(12)
                    objFEATURE.Vector3.K = contents(13)
                    Dim nextIndex As Integer = 14
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Second vector at 8 to 10, diameter at 11 and number of sides at 12; optional
                ' tail from 13.
                Case "POLYGON"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.Vector2 = New MMSFeatureVector
                    objFEATURE.Vector2.I = contents(8)
                    objFEATURE.Vector2.J = contents(9)
                    objFEATURE.Vector2.K = contents(10)
                    objFEATURE.POLYGON = New MMSFeaturePOLYGON
                    objFEATURE.POLYGON.Diameter = contents(11)
                    objFEATURE.POLYGON.Sides = contents(12)
                    Dim nextIndex As Integer = 13
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).ToUpper = "INNER" Or contents(nextIndex).ToUpper = "OUTER" Then
                            objFEATURE.POLYGON.IN_OUT = contents(nextIndex)
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Gap width at field 8 is stored on the feature itself; there is no INNER/OUTER
                ' check, so the tail at 9 is C( then UID(.
                Case "FLUSHGAP"
                    objFEATURE.Point1.X = contents(2)
                    objFEATURE.Point1.Y = contents(3)
                    objFEATURE.Point1.Z = contents(4)
                    objFEATURE.Vector1.I = contents(5)
                    objFEATURE.Vector1.J = contents(6)
                    objFEATURE.Vector1.K = contents(7)
                    objFEATURE.GAPWidth = contents(8)
                    Dim nextIndex As Integer = 9
                    If contents.Length > nextIndex Then
                        If contents(nextIndex).Trim.StartsWith("C(") Then
                            objFEATURE.CADPointer = MMSPlannerGetCADPointerValue(contents(nextIndex))
                            nextIndex = nextIndex + 1
                        End If
                        If contents.Length > nextIndex AndAlso contents(nextIndex).Trim.StartsWith("UID(") Then
                            objFEATURE.UID = MMSPlannerGetUIDValue(contents(nextIndex))
                        End If
                    End If
                ' Unlisted types return a feature holding only Type and Label.
                Case Else
                    'group as other features
            End Select

        Catch ex As Exception
            Throw ex
        End Try
        Return objFEATURE
    End Function


    ''' <summary>
    ''' Parses an FCF or CFCF value by character positions instead of a plain comma split, because
    ''' the tolerance, size and feature groups contain commas themselves. The label is the text
    ''' before the first comma; the first tolerance group starts at the first "(TOL(" after it.
    ''' Example: "F1,POSITION(TOL(0.1),DAT(A)),FEAT(C1),UID(9);" gives label F1, tolerance type
    ''' POSITION, tolerance text "TOL(0.1),DAT(A)", feature list C1 and UID "9".
    ''' </summary>
    Private Function MMSPlannerReadFCF(ByVal pstrCommand As String, ByVal pstrLine As String) As MMSDimension_IP
        Dim fcf As MMSDimension_IP = New MMSDimension_IP
        Try
            fcf.type = pstrCommand
            Dim labelDividerIndex As Integer = pstrLine.IndexOf(",")
            fcf.Label = pstrLine.Substring(0, labelDividerIndex)
            Dim tolElement1 As String = ""
            Dim tolElement2 As String = ""
            ' tol1Pos points at the "(" before TOL, which is 11 in the example, the bracket after
            ' POSITION; the +5 in the searches below skips "(TOL(" itself, so SIZE(, FEAT( and
            ' UID( are only looked for after it.
            Dim tol1Pos As Integer = pstrLine.IndexOf("(TOL(", labelDividerIndex)
            Dim tol2Pos As Integer = pstrLine.IndexOf("(TOL(", tol1Pos + 5)
            Dim sizePos As Integer = pstrLine.IndexOf("SIZE(", tol1Pos + 5)
            Dim featPos As Integer = pstrLine.IndexOf("FEAT(", tol1Pos + 5)
            Dim uidPos As Integer = pstrLine.IndexOf("UID(", tol1Pos + 5)
            Dim toleratEndPos As Integer
            ' The first group's text runs up to the second tolerance group if there is one, else
            ' up to SIZE(, else up to FEAT(. The example has neither a second group nor SIZE(, so
            ' it ends at FEAT( at position 29.
            If tol2Pos > 0 Then
                toleratEndPos = tol2Pos
            ElseIf sizePos > 0 Then
                toleratEndPos = sizePos
            ElseIf featPos > 0 Then
                toleratEndPos = featPos
            End If
            tolElement1 = pstrLine.Substring(tol1Pos, toleratEndPos - tol1Pos)
            ' Cutting at the last ")" of that slice drops the trailing comma: the slice
            ' "(TOL(0.1),DAT(A))," has its last ")" at 16, and taking 15 characters from tol1Pos +
            ' 1 gives "TOL(0.1),DAT(A)" without the outer brackets.
            Dim tol1EndPos As Integer = tolElement1.LastIndexOf(")")
            tolElement1 = pstrLine.Substring(tol1Pos + 1, tol1EndPos - 1)
            ' The tolerance type is the text between the last comma before "(TOL(" and that
            ' bracket; in the example "F1,POSITION" gives "POSITION".
            Dim tolTypeStr As String = pstrLine.Substring(0, tol1Pos)
            Dim tolTypeDividerPos As Integer = tolTypeStr.LastIndexOf(",")
            tolTypeStr = pstrLine.Substring(tolTypeDividerPos + 1, tol1Pos - tolTypeDividerPos - 1)
            fcf.ToleranceType = MMSPlannerReadFCF_ToleranceType(tolElement1)
            fcf.ToleranceType.type = tolTypeStr
            ' contentPos marks the character after the last parsed group, 28 in the example (the
            ' comma after the closing bracket), so free text between it and FEAT( can be located;
            ' the second tolerance and SIZE blocks move it further on.
            Dim contentPos As Integer = tol1Pos + tol1EndPos + 1
            ' A second tolerance group is cut the same way, ending at SIZE( or FEAT(, and is
            ' stored as ToleranceType2 with its own type name taken from the text before it.
            If tol2Pos > 0 Then
                Dim toleratEndPos2 As Integer
                If sizePos > 0 Then
                    toleratEndPos2 = sizePos
                ElseIf featPos > 0 Then
                    toleratEndPos2 = featPos
                End If
                tolElement2 = pstrLine.Substring(tol2Pos, toleratEndPos2 - tol2Pos)
                Dim tol2EndPos As Integer = tolElement2.LastIndexOf(")")
                tolElement2 = pstrLine.Substring(tol2Pos + 1, tol2EndPos - 1)
                Dim tolTypeStr2 As String = pstrLine.Substring(0, tol2Pos)
                Dim tolTypeDividerPos2 As Integer = tolTypeStr2.LastIndexOf(",")
                tolTypeStr2 = pstrLine.Substring(tolTypeDividerPos2 + 1, tol2Pos - tolTypeDividerPos2 - 1)
                fcf.ToleranceType2 = MMSPlannerReadFCF_ToleranceType(tolElement2)
                fcf.ToleranceType2.type = tolTypeStr2
                contentPos = tol2Pos + tol2EndPos + 1
            End If
            Dim sizeStr As String = ""
            ' The size group runs to the last ")," before FEAT(, so "SIZE(10,0.1,0.2),FEAT(..."
            ' yields "SIZE(10,0.1,0.2)", and contentPos moves to the comma after it.
            If sizePos > 0 Then
                sizeStr = pstrLine.Substring(sizePos, featPos - sizePos)
                Dim sizeEndPos As Integer = sizeStr.LastIndexOf("),")
                sizeStr = pstrLine.Substring(sizePos, sizeEndPos + 1)
                fcf.SIZE = MMSPlannerReadFCF_SIZE(sizeStr)
                contentPos = sizePos + sizeEndPos + 1
            End If
            Dim textStr As String = ""
            ' Text is taken only when more than two characters separate contentPos and FEAT(,
            ' skipping the commas on both sides: for "),ABC,FEAT(" contentPos is the first comma,
            ' FEAT( starts 5 further on, and the text is "ABC".
            If featPos - contentPos > 2 Then
                textStr = pstrLine.Substring(contentPos + 1, featPos - contentPos - 2)
                fcf.text = textStr
            End If
            Dim featStr As String = ""
            ' The feature group ends at the last ")," before UID( or, without a UID, at the last
            ' ");" of the line, so "FEAT(C1),UID(9);" yields "FEAT(C1)".
            If featPos > 0 Then
                If uidPos > 0 Then
                    featStr = pstrLine.Substring(featPos, uidPos - featPos)
                    Dim featEndPos As Integer = featStr.LastIndexOf("),")
                    featStr = pstrLine.Substring(featPos, featEndPos + 1)
                Else
                    featStr = pstrLine.Substring(featPos)
                    Dim featEndPos As Integer = featStr.LastIndexOf(");")
                    featStr = pstrLine.Substring(featPos, featEndPos + 1)
                End If
                fcf.FeatureLabels = MMSPlannerReadFCF_Features(featStr)
            End If
            ' The UID is read from UID( to the end of the line; MMSPlannerGetUIDValue stops at the
            ' first ")".
            If uidPos > 0 Then
                fcf.UID = MMSPlannerGetUIDValue(pstrLine.Substring(uidPos))
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return fcf
    End Function

    ''' <summary>
    ''' Splits a tolerance group into its tolerance part and datum part at ",DAT(", then reads the
    ''' tolerance elements in a fixed order after the value, each optional: NEGTOL(...),
    ''' EXTENDLENGTH(...), and up to two material modifiers starting with MMC, LMC or RFS. The datum
    ''' part holds up to three DAT(...) references. For "TOL(0.1),DAT(A)" the value is "0.1",
    ''' DiameterSymbol "0" and the datum name "A".
    ''' </summary>
    Private Function MMSPlannerReadFCF_ToleranceType(ByVal pstrTolTypeElement As String) As MMSDimensionTOLERANCE
        Dim tolType As MMSDimensionTOLERANCE = New MMSDimensionTOLERANCE
        Try
            Dim tolEstr As String = ""
            Dim tolDatstr As String = ""
            Dim datIndex As Integer = pstrTolTypeElement.IndexOf(",DAT(")
            If datIndex > 0 Then
                tolDatstr = pstrTolTypeElement.Substring(datIndex + 1)
                tolEstr = pstrTolTypeElement.Substring(0, datIndex)
            Else
                tolEstr = pstrTolTypeElement
            End If
            tolType.TOL = New MMSDimensionTOLERANCE_TOL
            Dim elements() As String = tolEstr.Split(",")
            'handle TOL
            Dim toleralceElementIndex As Integer = 0
            ' A leading "TOL(DIA" marks a diameter zone: DiameterSymbol becomes "1" and the value
            ' moves to the next element, so "TOL(DIA,0.2)" gives value "0.2" once the closing
            ' bracket is removed.
            If elements(toleralceElementIndex).StartsWith("TOL(DIA") Then
                tolType.TOL.DiameterSymbol = "1"
                toleralceElementIndex = toleralceElementIndex + 1
                tolType.TOL.value = elements(toleralceElementIndex)
            Else
                tolType.TOL.DiameterSymbol = "0"
                tolType.TOL.value = elements(toleralceElementIndex)
                If tolType.TOL.value.StartsWith("TOL(") Then
                    tolType.TOL.value = tolType.TOL.value.Replace("TOL(", "")
                End If
            End If
            ' Strips the closing bracket left when the value is the last element of the group, as
            ' in "TOL(0.1)" giving "0.1".
            If tolType.TOL.value.EndsWith(")") Then
                tolType.TOL.value = tolType.TOL.value.Replace(")", "")
            End If
            toleralceElementIndex = toleralceElementIndex + 1
            ' NEGTOL(...) loses its seven-character prefix and its final character: "NEGTOL(0.05)"
            ' (12 characters) gives Substring(7, 4) = "0.05". The extra strip below handles a
            ' second bracket when NEGTOL closes the whole group.
            If elements.Length > toleralceElementIndex AndAlso elements(toleralceElementIndex).StartsWith("NEGTOL(") Then
                tolType.TOL.NEGTOL = elements(toleralceElementIndex).Substring("NEGTOL(".Length, elements(toleralceElementIndex).Length - "NEGTOL(".Length - 1)
                If tolType.TOL.NEGTOL.EndsWith(")") Then
                    tolType.TOL.NEGTOL = tolType.TOL.NEGTOL.Replace(")", "")
                End If
                toleralceElementIndex = toleralceElementIndex + 1
            End If
            ' EXTENDLENGTH(...) is unwrapped the same way, dropping the prefix and one final
            ' character.
            If elements.Length > toleralceElementIndex AndAlso elements(toleralceElementIndex).StartsWith("EXTENDLENGTH(") Then
                tolType.TOL.EXTENDLENGTH = elements(toleralceElementIndex).Substring("EXTENDLENGTH(".Length, elements(toleralceElementIndex).Length - "EXTENDLENGTH(".Length - 1)
                toleralceElementIndex = toleralceElementIndex + 1
            End If

            ' Up to two material modifiers are read in sequence; the first match goes to
            ' MaterialModifier and a following one to MaterialModifier2, each stored as the
            ' element stands.
            If elements.Length > toleralceElementIndex AndAlso (elements(toleralceElementIndex).StartsWith("MMC") OrElse elements(toleralceElementIndex).StartsWith("LMC") OrElse elements(toleralceElementIndex).StartsWith("RFS")) Then
                tolType.TOL.MaterialModifier = elements(toleralceElementIndex)
                toleralceElementIndex = toleralceElementIndex + 1
            End If
            If elements.Length > toleralceElementIndex AndAlso (elements(toleralceElementIndex).StartsWith("MMC") OrElse elements(toleralceElementIndex).StartsWith("LMC") OrElse elements(toleralceElementIndex).StartsWith("RFS")) Then
                tolType.TOL.MaterialModifier2 = elements(toleralceElementIndex)
                toleralceElementIndex = toleralceElementIndex + 1
            End If

            'handle DAT
            If tolDatstr.Length > 0 Then
                ' The datum text is cut at each "DAT(" occurrence, dropping the comma before it.
                ' For "DAT(A),DAT(B),DAT(C)" the second starts at 7, so Substring(0, 6) gives
                ' "DAT(A)"; the third starts at 14, giving "DAT(B)" and "DAT(C)". The third string
                ' runs to the end of the text.
                Dim datum1Index As Integer = tolDatstr.IndexOf("DAT(")
                Dim datum2Index As Integer = tolDatstr.IndexOf("DAT(", datum1Index + 4)
                Dim datum3Index As Integer
                Dim datum1Str As String = ""
                Dim datum2Str As String = ""
                Dim datum3Str As String = ""
                If datum2Index > 0 Then
                    datum1Str = tolDatstr.Substring(0, datum2Index - 1)
                    datum3Index = tolDatstr.IndexOf("DAT(", datum2Index + 4)
                    If datum3Index > 0 Then
                        datum2Str = tolDatstr.Substring(datum2Index, datum3Index - datum2Index - 1)
                        datum3Str = tolDatstr.Substring(datum3Index)
                    Else
                        datum2Str = tolDatstr.Substring(datum2Index)
                    End If
                Else
                    datum1Str = tolDatstr
                End If
                ' DAT is set whenever there is datum text; DAT2 and DAT3 are set only when their
                ' strings are non-empty.
                tolType.DAT = MMSPlannerReadFCF_Tolerance_DAT(datum1Str)
                If datum2Str.Length > 0 Then
                    tolType.DAT2 = MMSPlannerReadFCF_Tolerance_DAT(datum2Str)
                End If
                If datum3Str.Length > 0 Then
                    tolType.DAT3 = MMSPlannerReadFCF_Tolerance_DAT(datum3Str)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return tolType
    End Function

    ''' <summary>
    ''' Reads one datum reference: the name from the DAT( element, then an optional MMC/LMC/RFS
    ''' modifier, then an optional DOF(...). The DOF cut drops the prefix and two final characters
    ''' because that element also carries the reference's closing bracket: "DAT(B,MMC,DOF(X))" gives
    ''' name "B", modifier "MMC" and DOF "X".
    ''' </summary>
    Private Function MMSPlannerReadFCF_Tolerance_DAT(ByVal pstrDATElement As String) As MMSDatumReference
        Dim datRef As MMSDatumReference = New MMSDatumReference
        Try
            Dim elements() As String = pstrDATElement.Split(",")
            Dim datElementIndex As Integer = 0
            If elements(datElementIndex).StartsWith("DAT(") Then
                datRef.DatumName = elements(datElementIndex).Replace("DAT(", "")
                If datRef.DatumName.EndsWith(")") Then
                    datRef.DatumName = datRef.DatumName.Replace(")", "")
                End If
                datElementIndex = datElementIndex + 1
            End If
            If elements.Length > datElementIndex AndAlso (elements(datElementIndex).StartsWith("MMC") OrElse elements(datElementIndex).StartsWith("LMC") OrElse elements(datElementIndex).StartsWith("RFS")) Then
                datRef.MaterialModifier = elements(datElementIndex)
                datElementIndex = datElementIndex + 1
            End If
            If elements.Length > datElementIndex AndAlso elements(datElementIndex).StartsWith("DOF(") Then
                datRef.DOF = elements(datElementIndex).Substring("DOF(".Length, elements(datElementIndex).Length - "DOF(".Length - 2)
                datElementIndex = datElementIndex + 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return datRef
    End Function

    ''' <summary>
    ''' Returns Nothing unless the text starts with "SIZE(". A leading "SIZE(DIA" sets
    ''' DiameterSymbol to "1" and moves the nominal to the next element; otherwise the nominal
    ''' shares the first element. "SIZE(10,0.1,0.2)" gives nominal "10" and plus_tol "0.1", with
    ''' minus_tol taken from the third element as split.
    ''' </summary>
    Private Function MMSPlannerReadFCF_SIZE(ByVal pstrSizeElement As String) As MMSDimensionTOLERANCE_SIZE
        Dim tolSIZE As MMSDimensionTOLERANCE_SIZE = Nothing
        Try
            If pstrSizeElement.StartsWith("SIZE(") Then
                tolSIZE = New MMSDimensionTOLERANCE_SIZE
                Dim elements() As String = pstrSizeElement.Split(",")
                Dim elementIndex As Integer = 0
                If elements(elementIndex).StartsWith("SIZE(DIA") Then
                    tolSIZE.DiameterSymbol = "1"
                    elementIndex = elementIndex + 1
                    tolSIZE.nominal = elements(elementIndex)
                    elementIndex = elementIndex + 1
                Else
                    tolSIZE.DiameterSymbol = "0"
                    tolSIZE.nominal = elements(elementIndex).Replace("SIZE(", "")
                    elementIndex = elementIndex + 1
                End If
                tolSIZE.plus_tol = elements(elementIndex)
                elementIndex = elementIndex + 1
                tolSIZE.minus_tol = elements(elementIndex)
                elementIndex = elementIndex + 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return tolSIZE
    End Function

    ''' <summary>
    ''' Splits the FEAT group on commas and strips the FEAT( prefix and any ")" from each element,
    ''' so "FEAT(C1,C2)" gives C1 and C2 in order. Every element is added, empty ones included.
    ''' </summary>
    Private Function MMSPlannerReadFCF_Features(ByVal pstrFeaturesElement As String) As List(Of String)
        Dim FeatureList As List(Of String) = New List(Of String)
        Try
            Dim elements() As String = pstrFeaturesElement.Split(",")
            Dim element As String = ""
            For i As Integer = 0 To elements.Length - 1
                element = elements(i)
                If element.StartsWith("FEAT(") Then
                    element = element.Replace("FEAT(", "")
                End If
                If element.EndsWith(")") Then
                    element = element.Replace(")", "")
                End If
                FeatureList.Add(element)
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return FeatureList
    End Function

    ''' <summary>
    ''' Fixed layout: the type goes to Generic.FeatureType rather than to Type, the point is at 2 to
    ''' 4, two vectors at 5 to 10, then diameter, length and angle at 11 to 13. Field 14 is taken as
    ''' the UID only when it starts with UID(; fewer than fourteen fields throw.
    ''' </summary>
    Private Function MMSPlannerReadGENCFEAT(ByVal pstrLine As String) As MMSFeature
        Dim objGENCFEATURE As MMSFeature = New MMSFeature
        Try
            objGENCFEATURE.Generic = New MMSFeatureGeneric
            Dim contents() As String = pstrLine.Split(",")
            objGENCFEATURE.Generic.FeatureType = contents(0)
            objGENCFEATURE.Label = contents(1)
            objGENCFEATURE.Point1.X = contents(2)
            objGENCFEATURE.Point1.Y = contents(3)
            objGENCFEATURE.Point1.Z = contents(4)
            objGENCFEATURE.Vector1.I = contents(5)
            objGENCFEATURE.Vector1.J = contents(6)
            objGENCFEATURE.Vector1.K = contents(7)
            objGENCFEATURE.Vector2 = New MMSFeatureVector
            objGENCFEATURE.Vector2.I = contents(8)
            objGENCFEATURE.Vector2.J = contents(9)
            objGENCFEATURE.Vector2.K = contents(10)
            objGENCFEATURE.Generic.diameter = contents(11)
            objGENCFEATURE.Generic.length = contents(12)
            objGENCFEATURE.Generic.angle = contents(13)
            If contents.Length > 14 AndAlso contents(14).StartsWith("UID(") Then
                objGENCFEATURE.UID = MMSPlannerGetUIDValue(contents(14))
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return objGENCFEATURE
    End Function

    ''' <summary>
    ''' Label and first feature come first. When a third field exists and is not a UID, it is the
    ''' location type followed by plus and minus tolerance, and the UID is searched from field 5
    ''' onward, stopping at the last field. For "L1,F1,T,0.1,0.1,UID(2);" the search finds the UID
    ''' at field 5 and stores "2"; extra fields before the UID are skipped unread.
    ''' </summary>
    Private Function MMSPlannerReadLOCATION(ByVal pstrLine As String) As MMSDimension
        Dim objLOCATION As MMSDimension = New MMSDimension
        Try
            Dim contents() As String = pstrLine.Split(",")
            objLOCATION.Label = contents(0)
            objLOCATION.LOCATION = New MMSDimension_LOCATION
            objLOCATION.FeatureId1 = contents(1)
            'issue in PC Dmis file, in some instance they only write one field, such as: DS5_10,UID(B), for contents(1)="UID(B)"
            If contents.Length > 2 Then
                If contents(2).StartsWith("UID(") = False Then
                    objLOCATION.LOCATION.location_type = contents(2)
                    objLOCATION.plus_tol = contents(3)
                    objLOCATION.minus_tol = contents(4)
                    Dim index As Integer = 5
                    Do While contents(index).StartsWith("UID(") = False AndAlso index < contents.Length - 1
                        index = index + 1
                    Loop
                    If contents(index).StartsWith("UID(") Then
                        objLOCATION.UID = MMSPlannerGetUIDValue(contents(index))
                    End If
                Else
                    ' With only label, feature and UID, the UID comes from the third field and no
                    ' type or tolerances are set.
                    objLOCATION.UID = MMSPlannerGetUIDValue(contents(2))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return objLOCATION
    End Function

    ''' <summary>
    ''' Three fixed fields, then an optional fourth whose text between the first "{" and the first
    ''' "}" becomes the value, so "{1.5}" gives "1.5".
    ''' </summary>
    Private Function MMSPlannerReadOVERRIDE(ByVal pstrLine As String) As MMSPlanner_OVERRIDE
        Dim objOVERRIDE As MMSPlanner_OVERRIDE = New MMSPlanner_OVERRIDE
        Try
            Dim contents() As String = pstrLine.Split(",")
            objOVERRIDE.DEFAULT = contents(0)
            objOVERRIDE.dtype_number = contents(1)
            objOVERRIDE.dtype_index = contents(2)
            If contents.Length > 3 Then
                Dim openBracketIndex As Integer = contents(3).IndexOf("{")
                Dim closeBracketIndex As Integer = contents(3).IndexOf("}")
                objOVERRIDE.value = contents(3).Substring(openBracketIndex + 1, closeBracketIndex - openBracketIndex - 1)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return objOVERRIDE
    End Function

    ''' <summary>
    ''' A SCAN detail object is attached before the type is known, so ignored and unlisted scan
    ''' types still return a feature with an empty SCAN part and no Type or Label. FREEFORM and the
    ''' 2D/3D forms share the tail handling: a C(...) element with an optional UID after it, or a
    ''' UID alone.
    ''' </summary>
    Private Function MMSPlannerReadSCAN(ByVal pstrLine As String) As MMSFeature
        Dim objSCAN As MMSFeature = New MMSFeature
        Dim objScanDetail As MMSFeatureSCAN = New MMSFeatureSCAN
        Try
            objSCAN.SCAN = objScanDetail
            Dim contents() As String = pstrLine.Split(",")
            Select Case contents(0).ToUpper
                Case "UV", "UVSTART"
                    'ignore, handled in CMMFeatScanConvertor.vb
                Case "FREEFORM", "FREEFORMSTART"
                    ' Both FREEFORM spellings are stored as "FREEFORM". The scan point text runs
                    ' from SCANPOINTS( to one character before C(, or before UID( when there is no
                    ' CAD pointer, which drops the separating comma.
                    objSCAN.Type = "FREEFORM"
                    objSCAN.Label = contents(1)
                    Dim scanPointsPos As Integer = pstrLine.IndexOf("SCANPOINTS(")
                    Dim CADPointerPos As Integer = pstrLine.IndexOf("C(")
                    If CADPointerPos < 0 Then
                        CADPointerPos = pstrLine.IndexOf("UID(")
                    End If
                    Dim scanPointsStr As String = pstrLine.Substring(scanPointsPos, CADPointerPos - scanPointsPos - 1)
                    objSCAN.SCAN.ScanPoints = MMSPlannerFeatureConvertScanPoints(scanPointsStr)
                    Dim CADPointerStr As String = pstrLine.Substring(CADPointerPos)
                    Dim CADPointerElements() As String = CADPointerStr.Split(",")
                    ' The tail from the pointer position is split on commas; its first element is
                    ' C(...) or, when no pointer was found, the UID.
                    If CADPointerElements(0).StartsWith("C(") Then
                        objSCAN.CADPointer = MMSPlannerGetCADPointerValue(CADPointerElements(0))
                        If CADPointerElements.Length > 1 AndAlso CADPointerElements(1).StartsWith("UID(") Then
                            objSCAN.UID = MMSPlannerGetUIDValue(CADPointerElements(1))
                        End If
                    ElseIf CADPointerElements(0).StartsWith("UID(") Then
                        objSCAN.UID = MMSPlannerGetUIDValue(CADPointerElements(0))
                    End If
                ' START variants are stored as plain 2D or 3D.
                Case "2D", "2DSTART", "3D", "3DSTART"
                    If contents(0) = "2DSTART" OrElse contents(0) = "2D" Then
                        objSCAN.Type = "2D"
                    ElseIf contents(0) = "3DSTART" OrElse contents(0) = "3D" Then
                        objSCAN.Type = "3D"
                    End If
                    objSCAN.Label = contents(1)
                    ' Spacing is field 2 and the vector fields 3 to 5; field 6, if present, starts
                    ' a BOUND( group, a CAD pointer or a UID.
                    objScanDetail.Spacing = contents(2)
                    objSCAN.Vector1.I = contents(3)
                    objSCAN.Vector1.J = contents(4)
                    objSCAN.Vector1.K = contents(5)
                    If contents.Length > 6 Then
                        If contents(6).StartsWith("BOUND(") Then
                            ' The boundary text runs from BOUND( to just before C(, or before UID(
                            ' without a pointer, and its PNT groups fill Point1 to Point3 through
                            ' ByRef parameters, which lets the helper create missing points that
                            ' are then copied back onto the feature.
                            Dim boundPointPos As Integer = pstrLine.IndexOf("BOUND(")
                            Dim CADPointerPos As Integer = pstrLine.IndexOf("C(")
                            If CADPointerPos < 0 Then
                                CADPointerPos = pstrLine.IndexOf("UID(")
                            End If
                            Dim boundPointsStr As String = pstrLine.Substring(boundPointPos, CADPointerPos - boundPointPos - 1)
                            MMSPlannerFeatureConvertBoundPoints(boundPointsStr, objSCAN.Point1, objSCAN.Point2, objSCAN.Point3)
                            Dim CADPointerStr As String = pstrLine.Substring(CADPointerPos)
                            Dim CADPointerElements() As String = CADPointerStr.Split(",")
                            If CADPointerElements(0).StartsWith("C(") Then
                                objSCAN.CADPointer = MMSPlannerGetCADPointerValue(CADPointerElements(0))
                                If CADPointerElements.Length > 1 AndAlso CADPointerElements(1).StartsWith("UID(") Then
                                    objSCAN.UID = MMSPlannerGetUIDValue(CADPointerElements(1))
                                End If
                            ElseIf CADPointerElements(0).StartsWith("UID(") Then
                                objSCAN.UID = MMSPlannerGetUIDValue(CADPointerElements(0))
                            End If
                        ElseIf contents(6).StartsWith("C(") Then
                            objSCAN.CADPointer = MMSPlannerGetCADPointerValue(contents(6))
                            If contents.Length > 7 AndAlso contents(7).StartsWith("UID(") Then
                                objSCAN.UID = MMSPlannerGetUIDValue(contents(7))
                            End If
                        ElseIf contents(6).StartsWith("UID(") Then
                            objSCAN.UID = MMSPlannerGetUIDValue(contents(6))
                        End If
                    End If
                Case Else
                    'just not handling it for now. but it could be error
            End Select
        Catch ex As Exception
            Throw ex
        End Try
        Return objSCAN
    End Function

    ''' <summary>
    ''' The whole value with semicolons removed becomes the axis text; no splitting is done.
    ''' </summary>
    Private Function MMSPlannerReadWORKPLANE(ByVal pstrLine As String) As MMSPlanner_WORKPLANE
        Dim WORKPLANE As New MMSPlanner_WORKPLANE
        WORKPLANE.Axis = pstrLine.Replace(";", "")
        Return WORKPLANE
    End Function

    ''' <summary>
    ''' Walks the PNT( groups in order: the text up to the next ")" is split into X, Y, Z, I, J, K.
    ''' "SCANPOINTS(PNT(1,2,3,0,0,1)" finds PNT( at 11 and yields one point at (1,2,3) with vector
    ''' (0,0,1). The caller's text begins with SCANPOINTS(, so the first PNT( lies past position 0
    ''' as the loop test needs.
    ''' </summary>
    Private Function MMSPlannerFeatureConvertScanPoints(ByVal pstrSCANPOINTS As String) As List(Of MMSFeatureScanPoint)
        Dim lstScanPoints As List(Of MMSFeatureScanPoint) = New List(Of MMSFeatureScanPoint)
        Dim scanPointPos As Integer
        Dim scanPointEndPos As Integer
        scanPointPos = 0
        scanPointPos = pstrSCANPOINTS.IndexOf("PNT(")
        Do While scanPointPos > 0 AndAlso scanPointPos < pstrSCANPOINTS.Length - 1
            scanPointEndPos = pstrSCANPOINTS.IndexOf(")", scanPointPos)
            Dim scanPointStr As String = pstrSCANPOINTS.Substring(scanPointPos + 4, scanPointEndPos - scanPointPos - 4)
            Dim elements() As String = scanPointStr.Split(",")
            Dim scanPoint As MMSFeatureScanPoint = New MMSFeatureScanPoint
            scanPoint.Point = New MMSFeaturePoint
            scanPoint.Vector = New MMSFeatureVector
            scanPoint.Point.X = elements(0)
            scanPoint.Point.Y = elements(1)
            scanPoint.Point.Z = elements(2)
            scanPoint.Vector.I = elements(3)
            scanPoint.Vector.J = elements(4)
            scanPoint.Vector.K = elements(5)
            lstScanPoints.Add(scanPoint)

            ' Searching from the closing bracket means the same PNT( is not found again; the loop
            ' ends when IndexOf returns -1.
            scanPointPos = pstrSCANPOINTS.IndexOf("PNT(", scanPointEndPos)
        Loop
        Return lstScanPoints
    End Function

    ''' <summary>
    ''' Fills up to three points from the first three PNT( groups, taking only the first three
    ''' numbers of each as X, Y and Z. A point is created only if the caller passed Nothing. Each
    ''' later group is searched from the previous closing bracket; when one is missing, it and the
    ''' points after it are left as they were. Empty input returns at once.
    ''' </summary>
    Private Sub MMSPlannerFeatureConvertBoundPoints(ByVal pstrBoundPoints As String, ByRef pobjPoint1 As MMSFeaturePoint, ByRef pobjPoint2 As MMSFeaturePoint, ByRef pobjPoint3 As MMSFeaturePoint)
        If String.IsNullOrEmpty(pstrBoundPoints) Then
            Exit Sub
        End If
        Dim boundStartPos As Integer = 0
        Dim boundEndPos As Integer = 0
        Dim boundPointStr As String = ""
        boundStartPos = pstrBoundPoints.IndexOf("PNT(")
        boundEndPos = pstrBoundPoints.IndexOf(")", boundStartPos)
        ' Requires a PNT( past position 0 with a ")" after it; the caller's text begins with
        ' BOUND(, so a first group is never at position 0.
        If boundStartPos > 0 AndAlso boundEndPos > boundStartPos Then
            boundPointStr = pstrBoundPoints.Substring(boundStartPos + 4, boundEndPos - boundStartPos - 4)
            Dim elements() As String = boundPointStr.Split(",")
            If pobjPoint1 Is Nothing Then
                pobjPoint1 = New MMSFeaturePoint
            End If
            pobjPoint1.X = elements(0)
            pobjPoint1.Y = elements(1)
            pobjPoint1.Z = elements(2)

            boundStartPos = pstrBoundPoints.IndexOf("PNT(", boundEndPos)
            If boundStartPos > 0 Then
                boundEndPos = pstrBoundPoints.IndexOf(")", boundStartPos)
                If boundEndPos > boundStartPos Then
                    boundPointStr = pstrBoundPoints.Substring(boundStartPos + 4, boundEndPos - boundStartPos - 4)
                    elements = boundPointStr.Split(",")
                    If pobjPoint2 Is Nothing Then
                        pobjPoint2 = New MMSFeaturePoint
                    End If
                    pobjPoint2.X = elements(0)
                    pobjPoint2.Y = elements(1)
                    pobjPoint2.Z = elements(2)

                    boundStartPos = pstrBoundPoints.IndexOf("PNT(", boundEndPos)
                    If boundStartPos > 0 Then
                        boundEndPos = pstrBoundPoints.IndexOf(")", boundStartPos)
                        If boundEndPos > boundStartPos Then
                            boundPointStr = pstrBoundPoints.Substring(boundStartPos + 4, boundEndPos - boundStartPos - 4)
                            elements = boundPointStr.Split(",")
                            If pobjPoint3 Is Nothing Then
                                pobjPoint3 = New MMSFeaturePoint
                            End If
                            pobjPoint3.X = elements(0)
                            pobjPoint3.Y = elements(1)
                            pobjPoint3.Z = elements(2)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
End Namespace
