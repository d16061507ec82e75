' Reads an inspection plan XML file into an MMSPlannerContainer and exposes it through
' IMMSPlannerParser.MMSPlannerReadFile, which is the only public entry point. The file is loaded
' into an XmlDocument, then the planHeader element fills a header object and the planList element
' is searched for feature, comment, datum and dimension elements, each handed to its own reader.
' Every reader takes XmlNode or XmlNodeList input and builds plain data objects. Attribute values
' all pass through one helper that trims them and yields an empty string for missing nodes or
' attributes. The only state is the file path given to the constructor.
Option Explicit On
Option Strict On

Imports System.Xml

Namespace RENVATEC.InspectionPlan
''' <summary>
''' Parses M-Connect Inspection Plans in XML format.
''' </summary>
Public Class MMSPlannerXMLParser : Implements IMMSPlannerParser

   ''' <summary>
   ''' Path of the plan file; set once by the constructor and used both to seed the container and as
   ''' the source for XmlDocument.Load.
   ''' </summary>
   Private mstrXMLFileName As String

   ''' <summary>
   ''' Only stores the path; nothing is opened or validated until MMSPlannerReadFile is called, so a
   ''' bad path fails at read time.
   ''' </summary>
   Public Sub New(ByVal pstrFileName As String)
      mstrXMLFileName = pstrFileName
   End Sub
   ''' <summary>
   '''  Returns inspection plan data structure containing all M-Connect Inspection Plan Data.
   ''' </summary>
   Public Function MMSPlannerReadFile() As MMSPlannerContainer Implements IMMSPlannerParser.MMSPlannerReadFile

      Dim result As MMSPlannerContainer = Nothing
      Dim xmlDoc As XmlDocument

      ' The container is created before the file is loaded, so it always carries the file name,
      ' even when the document has no header or plan list.
      Try
         '   Setup data structure to hold plan information:

         result = New MMSPlannerContainer(mstrXMLFileName)

         '   Load the xml file into the parser:
         xmlDoc = New XmlDocument()
         ' Load reads and parses the whole file at once; a missing file or malformed XML raises
         ' here and leaves through the Catch without a partial result.
         xmlDoc.Load(mstrXMLFileName)

         '   Setup a node to work with:
         Dim objNode As XmlNode = Nothing

         '   Parse the Inspection Plan Header information into the appropriate data structure:
         objNode = xmlDoc.SelectSingleNode("/inspectionPlan/planHeader")
         ' The header is optional: if /inspectionPlan/planHeader is absent, PlannerHeader is
         ' simply not assigned.
         If objNode IsNot Nothing Then
            result.PlannerHeader = MMSPlannerReadPlanHeader(objNode)
         End If

         '   Parse the Inspection Plan Definition into the appropriate data structures:
         objNode = xmlDoc.SelectSingleNode("/inspectionPlan/planList")
         ' The plan list is optional too; without it, Features, PlannerComments, Datums and
         ' Dimensions are left as the container created them.
         If objNode IsNot Nothing Then
            ' The container goes in ByRef and comes back as the same object, so this assignment
            ' keeps the reference that was already held.
            result = MMSPlannerReadPlanList(objNode, result)
         End If

      Catch ex As Exception
         Throw ex
      End Try

      ' Reached only when parsing succeeded; any failure above has already thrown.
      Return result

   End Function
   ''' <summary>
   ''' Reads an attribute value from a node and returns it as a string value.
   ''' </summary>
   Private Function MMSPlannerGetNodeAttribute(ByVal pobjNode As XmlNode, ByVal pstrAttribute As String) As String
      ' Single-name form: passes an empty second name so the fallback lookup in the three-argument
      ' overload is skipped.
      Return MMSPlannerGetNodeAttribute(pobjNode, pstrAttribute, String.Empty)
   End Function
   ''' <summary>
   ''' Reads an attribute value from a node and returns it as a string value.  If the first attribute is not a valid value, an
   ''' optional second attribute value can be checked (If pstrAttribute2 is a valid value).
   ''' </summary>
   Private Function MMSPlannerGetNodeAttribute(ByVal pobjNode As XmlNode, ByVal pstrAttribute As String, ByVal pstrAttribute2 As String) As String

      ' Starts as an empty string, so a missing node, missing attribute or empty fallback name all
      ' return "" rather than Nothing; callers rely on this and never null-check the result.
      Dim result As String = String.Empty

      If pobjNode IsNot Nothing Then
         ' The primary name wins whenever that attribute exists, even if its value is blank; the
         ' fallback is tried only when the attribute is absent altogether.
         If pobjNode.Attributes.GetNamedItem(pstrAttribute) IsNot Nothing Then
            result = pobjNode.Attributes.GetNamedItem(pstrAttribute).Value
            result = result.Trim()
         Else
            ' Example: for a point written as X="1.5" with no lowercase x, the lookup of "x"
            ' fails, "X" is found and " 1.5 " would come back as "1.5".
            If Not String.IsNullOrEmpty(pstrAttribute2) AndAlso pobjNode.Attributes.GetNamedItem(pstrAttribute2) IsNot Nothing Then
               result = pobjNode.Attributes.GetNamedItem(pstrAttribute2).Value
               result = result.Trim()
            End If
         End If
      End If
      ' Attribute lookups in XML are case-sensitive, so "Value" would not match "value" and would
      ' produce an empty result.
      Return result

   End Function

   ''' <summary>
   ''' Fills the four collections of the container from the planList element; each query uses ".//",
   ''' so matching elements are collected at any depth below planList, in document order.
   ''' </summary>
   Private Function MMSPlannerReadPlanList(ByVal pobjNodePlanList As XmlNode, ByRef pobjMMSPlannerContainer As MMSPlannerContainer) As MMSPlannerContainer
      Dim objNodeList As XmlNodeList = Nothing

      '   Features:
      objNodeList = pobjNodePlanList.SelectNodes(".//feature")
      ' Any feature element found anywhere under planList becomes an entry, including ones nested
      ' inside other elements.
      pobjMMSPlannerContainer.Features = MMSPlannerReadFeatures(objNodeList)
      '   Comments:
      objNodeList = pobjNodePlanList.SelectNodes(".//comment")
      ' Comments become plain strings taken from the element text; no attributes are read.
      pobjMMSPlannerContainer.PlannerComments = MMSPlannerReadComments(objNodeList)
      '   Datums
      objNodeList = pobjNodePlanList.SelectNodes(".//datum")
      ' Datums are read from their attributes plus an optional guid child.
      pobjMMSPlannerContainer.Datums = MMSPlannerReadDatums(objNodeList)
      '   Dimensions:
      objNodeList = pobjNodePlanList.SelectNodes(".//dimension")
      ' Unlike the other three readers, this one can return Nothing when there are no dimension
      ' elements at all.
      pobjMMSPlannerContainer.Dimensions = MMSPlannerReadDimensions(objNodeList)
      Return pobjMMSPlannerContainer
   End Function
   ''' <summary>
   ''' Reads the A and B section header information for the inspection plan.
   ''' </summary>
   Private Function MMSPlannerReadPlanHeader(ByVal pobjNode As XmlNode) As MMSPlannerPlanHeader

      ' The header is built field by field; each lookup is a direct child of planHeader, and a
      ' missing child gives empty strings for its fields because the attribute helper accepts a
      ' Nothing node.
      Dim result As MMSPlannerPlanHeader = Nothing
      Dim objNode As XmlNode = Nothing

      Try
         result = New MMSPlannerPlanHeader

         '   Capture the CAD File Information:
         objNode = pobjNode.SelectSingleNode("cadInfo")
         ' cadInfo carries three attributes; note the revision attribute here is named "rev",
         ' while inspectionPlanInfo below uses "revision".
         result.CadInfo_id = MMSPlannerGetNodeAttribute(objNode, "id")
         result.CadInfo_name = MMSPlannerGetNodeAttribute(objNode, "name")
         result.CadInfo_revision = MMSPlannerGetNodeAttribute(objNode, "rev")

         '   Capture Inspection Plan information:
         objNode = pobjNode.SelectSingleNode("inspectionPlanInfo")
         ' Name, revision and units come from attributes of the inspectionPlanInfo child.
         result.InspectionPlanInfo_name = MMSPlannerGetNodeAttribute(objNode, "name")
         result.InspectionPlanInfo_revision = MMSPlannerGetNodeAttribute(objNode, "revision")
         result.InspectionPlanInfo_units = MMSPlannerGetNodeAttribute(objNode, "units")

         '   Capture Planner Software Information:
         objNode = pobjNode.SelectSingleNode("planInfo")
         ' Application, vendor and version of the planning software come from the planInfo child.
         result.PlanInfo_application = MMSPlannerGetNodeAttribute(objNode, "application")
         result.PlanInfo_vendor = MMSPlannerGetNodeAttribute(objNode, "vendor")
         result.PlanInfo_version = MMSPlannerGetNodeAttribute(objNode, "version")

         '   Additional Information:
         '  Name of Planning Creator:
         objNode = pobjNode.SelectSingleNode("planCreator")
         ' From here on, each header item is a separate child element whose text lives in a
         ' "name", "dateTime" or "value" attribute, never in element text.
         result.PlanCreator = MMSPlannerGetNodeAttribute(objNode, "name")

         '  Date of Plan Creation
         objNode = pobjNode.SelectSingleNode("planCreated")
         ' Creation and revision times are kept as the raw attribute strings; no date parsing
         ' happens here.
         result.PlanCreationDateTime = MMSPlannerGetNodeAttribute(objNode, "dateTime")

         '  Last Revision Date:
         objNode = pobjNode.SelectSingleNode("planRevised")
         result.PlanRevisedDateTime = MMSPlannerGetNodeAttribute(objNode, "dateTime")

         '  Part Name:
         objNode = pobjNode.SelectSingleNode("partName")
         result.PlanPartName = MMSPlannerGetNodeAttribute(objNode, "value")

         '  Part Revision
         objNode = pobjNode.SelectSingleNode("revision")
         result.PlanRevision = MMSPlannerGetNodeAttribute(objNode, "value")

         '  Current Plan Name:
         objNode = pobjNode.SelectSingleNode("inspectionPlanName")
         result.PlanPlanName = MMSPlannerGetNodeAttribute(objNode, "value")

         '  Product/Documentation Notes (not in current basic template):
         objNode = pobjNode.SelectSingleNode("PlanDocumentationNotes")
         ' PlanDocumentationNotes, WorkInstructions and ReportNotes are matched with capitalised
         ' element names, unlike the lowercase names above; XPath matching is case-sensitive.
         result.PlanDocumentationNotes = MMSPlannerGetNodeAttribute(objNode, "value")

         '   Work Instructions
         objNode = pobjNode.SelectSingleNode("WorkInstructions")
         result.WorkInstructions = MMSPlannerGetNodeAttribute(objNode, "value")

         '  Report Notes (Notes to be included on reports, but not displayed on part - no need to display as DP annotations):
         objNode = pobjNode.SelectSingleNode("ReportNotes")
         result.ReportNotes = MMSPlannerGetNodeAttribute(objNode, "value")


      Catch ex As Exception
         ' Wraps any failure with the header element's markup so the offending XML can be seen;
         ' the inner exception is not attached.
         Throw New Exception("Failed to part node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Each comment becomes the element's InnerText, which joins the text of all its descendants and
   ''' is not trimmed; an empty node list gives an empty list.
   ''' </summary>
   Private Function MMSPlannerReadComments(ByVal pobjNodeList As XmlNodeList) As List(Of String)
      Dim result As New List(Of String)
      Try
         For Each objNode As XmlNode In pobjNodeList
            result.Add(objNode.InnerText)
         Next

      Catch ex As Exception
         Throw New Exception("Failed to parse Comment nodes: " & ex.Message)
      End Try

      Return result
   End Function


   ''' <summary>
   ''' Builds one MMSFeature per feature element: type, id and optional guid first, then geometry
   ''' and type-specific attributes chosen by the type string.
   ''' </summary>
   Private Function MMSPlannerReadFeatures(ByVal pobjNodeList As XmlNodeList) As List(Of MMSFeature)
      Dim result As List(Of MMSFeature)
      Try
         result = New List(Of MMSFeature)

         ' Every feature element is added, including ones whose type is not recognised, so the
         ' output count equals the node count.
         For Each objFeatureNode As XmlNode In pobjNodeList

            Dim objFeature As New MMSFeature
            '   Friendly Name, Feature ID, Feature Type:
            objFeature.Type = MMSPlannerGetNodeAttribute(objFeatureNode, "type")
            ' The feature's id attribute is stored as its Label; dimensions and datums refer to
            ' features by this value through featureId.
            objFeature.Label = MMSPlannerGetNodeAttribute(objFeatureNode, "id")
            '
            '   Handle Additional Information Such as:
            '
            Dim objNode As XmlNode = Nothing
            'GUID - Feature UID
            objNode = MMSPlannerGetFeatureNode(objFeatureNode, "guid")
            ' The guid is optional; when absent FeatureUID keeps whatever MMSFeature initialises
            ' it to.
            If objNode IsNot Nothing Then
               objFeature.FeatureUID = MMSPlannerGetNodeAttribute(objNode, "value")
            End If

            ' Both sides of each Case are upper-cased, so the match ignores case: "SurfacePoint",
            ' "surfacepoint" and "SURFACEPOINT" all take the first branch. A missing type
            ' attribute gives "" and falls to Case Else.
            Select Case objFeature.Type.ToUpper()
               ' Point features read the first point child and the first vector child; a missing
               ' child leaves Point1 or Vector1 as Nothing, since the readers return Nothing for a
               ' Nothing node.
               Case "surfacePoint".ToUpper(), "vectorpoint".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector")
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)

               Case "edgePoint".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)

               Case "anglePoint".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 2)
                  objFeature.Vector3 = MMSPlannerReadFeatureVector(objNode)

               Case "cornerPoint".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 2)
                  objFeature.Vector3 = MMSPlannerReadFeatureVector(objNode)

               ' For lines, two indexed points give the start and end, followed by up to three
               ' vectors and a length from MMSPlannerReadFeatureLine.
               Case "line".ToUpper()
                  'feature:line
                  '   points:=has use multipe points for start and end points of the line.
                  '   vectors:=Face?, Edge?, Line?
                  '   extents element, length:=point to point
                  '   angle
                  '   normalVector
                  '   directionVector
                  ' use multiple points to support the notion when we pick an edge, pick a surface and request the edge fitted or based on the surface

                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 0)
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 1)
                  objFeature.Point2 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 2)
                  objFeature.Vector3 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  '   Length
                  objFeature.LINE = MMSPlannerReadFeatureLine(objFeatureNode)

               ' Planes take one point and two vectors and have no extra attribute reader.
               Case "plane".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)

               Case "circle".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.CIRCLE = MMSPlannerReadFeatureCircle(objFeatureNode)

               Case "ellipse".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.ELLIPSE = MMSPlannerReadFeatureEllipse(objFeatureNode)

               ' All three slot variants share one layout and one MMSFeatureSLOT reader; the
               ' variant is known only from Type.
               Case "squareslot".ToUpper(), "roundslot".ToUpper(), "notchslot".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.SLOT = MMSPlannerReadFeatureSlot(objFeatureNode)

               ' Flush-and-gap stores just a width string, in GAPWidth, instead of an attribute
               ' object.
               Case "flushandgap".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 2)
                  objFeature.Vector3 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.GAPWidth = MMSPlannerReadFeatureFlushAndGap(objFeatureNode)

               Case "polygon".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.POLYGON = MMSPlannerReadFeaturePolygon(objFeatureNode)

               Case "cylinder".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.CYLINDER = MMSPlannerReadFeatureCylinder(objFeatureNode)

               Case "cone".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.CONE = MMSPlannerReadFeatureCone(objFeatureNode)

               Case "sphere".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point")
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 0)
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector", 1)
                  objFeature.Vector2 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.SPHERE = MMSPlannerReadFeatureSphere(objFeatureNode)

               ' Edge and 3D scans read three indexed points, the first vector child and a spacing
               ' value.
               Case "edgescan".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 0)
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 1)
                  objFeature.Point2 = MMSPlannerReadFeaturePoint(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 2)
                  objFeature.Point3 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector")
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.SCAN = MMSPlannerReadFeatureEdgeScan(objFeatureNode)

               Case "3dscan".ToUpper()
                  '   Get Point
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 0)
                  objFeature.Point1 = MMSPlannerReadFeaturePoint(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 1)
                  objFeature.Point2 = MMSPlannerReadFeaturePoint(objNode)
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "point", 2)
                  objFeature.Point3 = MMSPlannerReadFeaturePoint(objNode)
                  '   Get Vector
                  objNode = MMSPlannerGetFeatureNode(objFeatureNode, "vector")
                  objFeature.Vector1 = MMSPlannerReadFeatureVector(objNode)
                  '   Attributes:
                  objFeature.SCAN = MMSPlannerReadFeature3DScan(objFeatureNode)

               ' Freeform scans have no fixed point or vector fields; all geometry goes into
               ' SCAN.ScanPoints.
               Case "freeformscan".ToUpper()
                  '   Get Attributes:
                  '   Points/Vectors:
                  objFeature.SCAN = MMSPlannerReadFeatureFreeformScan(objFeatureNode)

               ' MMSPlannerReadFeatureGeneric creates an empty MMSFeatureGeneric without reading
               ' the node passed to it, so no geometry or attributes are captured for this type.
               Case "generic".ToUpper()
                  '   Get Attributes:
                  objFeature.Generic = MMSPlannerReadFeatureGeneric(objNode)

               ' A set holds only the ids of its member features, read from featureId children.
               Case "set".ToUpper()
                  objFeature.FEATURESET = MMSPlannerReadFeatureSet(objFeatureNode)

               ' Unknown types are only reported through Debug.Print, which runs only in debug
               ' builds; the feature is still added with its type, label and UID.
               Case Else
                  System.Diagnostics.Debug.Print("Unhandled feature type: " & objFeature.Type)

            End Select

            result.Add(objFeature)
         Next

      Catch ex As Exception
         Throw ex
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Relative XPath on the feature node, so only direct children with that name match, and the
   ''' first of them is returned.
   ''' </summary>
   Private Function MMSPlannerGetFeatureNode(ByVal pobjFeatureNode As XmlNode, ByVal pstrNodeName As String) As XmlNode
      Return pobjFeatureNode.SelectSingleNode(pstrNodeName)
   End Function

   ''' <summary>
   ''' Looks up the n-th child named pstrNodeName and falls back to pstrNodeName2 only when there
   ''' are no children with the first name; the two spellings are never mixed. Example: with two
   ''' "Angle" children and no "angle", index 1 returns the second "Angle".
   ''' </summary>
   Private Function MMSPlannerGetFeatureNode(ByVal pobjFeatureNode As XmlNode, ByVal pstrNodeName As String, ByVal pstrNodeName2 As String, ByVal pintIndex As Integer) As XmlNode

      Dim objNodeList As XmlNodeList = pobjFeatureNode.SelectNodes(pstrNodeName)
      If objNodeList.Count() = 0 Then
         objNodeList = pobjFeatureNode.SelectNodes(pstrNodeName2)
      End If

      ' Count greater than the index is the bounds check: index 2 needs at least three matches,
      ' otherwise Nothing is returned.
      If objNodeList.Count() > pintIndex Then
         Return objNodeList.Item(pintIndex)
      End If

      Return Nothing

   End Function

   ''' <summary>
   ''' Index form without a fallback name; readers call it when one element type can repeat, such as
   ''' several vector or point children.
   ''' </summary>
   Private Function MMSPlannerGetFeatureNode(ByVal pobjFeatureNode As XmlNode, ByVal pstrNodeName As String, ByVal pintIndex As Integer) As XmlNode

      Dim objNodeList As XmlNodeList = pobjFeatureNode.SelectNodes(pstrNodeName)

      If objNodeList.Count() > pintIndex Then
         Return objNodeList.Item(pintIndex)
      End If

      Return Nothing

   End Function

   ''' <summary>
   ''' Returns Nothing for a Nothing node so optional point children pass through cleanly;
   ''' coordinates are kept as trimmed strings, not numbers.
   ''' </summary>
   Private Function MMSPlannerReadFeaturePoint(ByVal pobjNode As XmlNode) As MMSFeaturePoint

      Dim result As MMSFeaturePoint = Nothing

      Try
         If pobjNode IsNot Nothing Then
            result = New MMSFeaturePoint
            ' Lowercase coordinate attributes are preferred and uppercase is accepted as a
            ' fallback.
            result.X = MMSPlannerGetNodeAttribute(pobjNode, "x", "X")
            result.Y = MMSPlannerGetNodeAttribute(pobjNode, "y", "Y")
            result.Z = MMSPlannerGetNodeAttribute(pobjNode, "z", "Z")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try
      Return result

   End Function

   ''' <summary>
   ''' Vectors read i, j, k and a type attribute, lowercase only; like points, they return Nothing
   ''' for a Nothing node and keep string values.
   ''' </summary>
   Private Function MMSPlannerReadFeatureVector(ByVal pobjNode As XmlNode) As MMSFeatureVector

      Dim result As MMSFeatureVector = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureVector
            result.I = MMSPlannerGetNodeAttribute(pobjNode, "i")
            result.J = MMSPlannerGetNodeAttribute(pobjNode, "j")
            result.K = MMSPlannerGetNodeAttribute(pobjNode, "k")
            result.type = MMSPlannerGetNodeAttribute(pobjNode, "type")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Line length comes from the value attribute of a length child; a missing child gives an empty
   ''' Length, not Nothing.
   ''' </summary>
   Private Function MMSPlannerReadFeatureLine(ByVal pobjNode As XmlNode) As MMSFeatureLine

      Dim result As MMSFeatureLine = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureLine
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("length")
            result.Length = MMSPlannerGetNodeAttribute(objNode, "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Circle diameter comes from the first diameter child.
   ''' </summary>
   Private Function MMSPlannerReadFeatureCircle(ByVal pobjNode As XmlNode) As MMSFeatureCircle

      Dim result As MMSFeatureCircle = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureCircle
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("diameter")
            result.Diameter = MMSPlannerGetNodeAttribute(objNode, "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   Private Function MMSPlannerReadFeatureEllipse(ByVal pobjNode As XmlNode) As MMSFeatureELLIPSE

      Dim result As MMSFeatureELLIPSE = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureELLIPSE
            ' Two diameter children are expected in document order, the first for Diameter1 and
            ' the second for Diameter2.
            Dim objNodeList As XmlNodeList = pobjNode.SelectNodes("diameter")
            result.Diameter1 = MMSPlannerGetNodeAttribute(objNodeList.Item(0), "value")
            ' XmlNodeList.Item returns Nothing past the end, so with one diameter child Diameter2
            ' becomes an empty string through the attribute helper.
            result.Diameter2 = MMSPlannerGetNodeAttribute(objNodeList.Item(1), "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   Private Function MMSPlannerReadFeatureSlot(ByVal pobjNode As XmlNode) As MMSFeatureSLOT

      Dim result As MMSFeatureSLOT = Nothing

      Try
         'Slot.
         '	Slot (rounded, Square, Notch).
         '	Point, Vector1,
         '	Length,
         '	width, Dia, Diameter.
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureSLOT
            ' Slots read length and width children; the shape variant is not stored here.
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("length")
            result.Length = MMSPlannerGetNodeAttribute(objNode, "value")
            objNode = pobjNode.SelectSingleNode("width")
            result.Width = MMSPlannerGetNodeAttribute(objNode, "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   Private Function MMSPlannerReadFeatureFlushAndGap(ByVal pobjNode As XmlNode) As String

      Try
         If pobjNode Is Nothing = False Then

            Dim objNode As XmlNode = pobjNode.SelectSingleNode("width")

            ' Returns only the width string; Nothing is returned just when the feature node itself
            ' is Nothing.
            Return MMSPlannerGetNodeAttribute(objNode, "value")

         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return Nothing

   End Function
   ''' <summary>
   ''' Polygons read diameter and sides, both kept as strings.
   ''' </summary>
   Private Function MMSPlannerReadFeaturePolygon(ByVal pobjNode As XmlNode) As MMSFeaturePOLYGON

      Dim result As MMSFeaturePOLYGON = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeaturePOLYGON
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("diameter")
            result.Diameter = MMSPlannerGetNodeAttribute(objNode, "value")
            objNode = pobjNode.SelectSingleNode("sides")
            result.Sides = MMSPlannerGetNodeAttribute(objNode, "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Cylinders read diameter and length, then up to two angle children tagged by type as start or
   ''' end.
   ''' </summary>
   Private Function MMSPlannerReadFeatureCylinder(ByVal pobjNode As XmlNode) As MMSFeatureCylinder

      Dim result As MMSFeatureCylinder = Nothing

      Try
         'Cylinder.
         '  Point,Vector1, Vector 2 (Axis), 
         '	Diameter, Dia, Length.
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureCylinder
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("diameter")
            result.Diameter = MMSPlannerGetNodeAttribute(objNode, "value")
            objNode = pobjNode.SelectSingleNode("length")
            result.Length = MMSPlannerGetNodeAttribute(objNode, "value")

            ' The first angle element (lowercase, else capitalised) is examined; its type
            ' attribute decides which field receives its value.
            objNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 0)
            Dim strType As String = MMSPlannerGetNodeAttribute(objNode, "type")
            ' The type is matched without regard to case; an angle with no type or another type is
            ' ignored, and if both angles say "start" the second overwrites the first.
            Select Case strType.ToLower()
               Case "start"
                  result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
               Case "end"
                  result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
            End Select
            ' The second angle is handled the same way, so start and end can appear in either
            ' order.
            objNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 1)
            strType = MMSPlannerGetNodeAttribute(objNode, "type")
            Select Case strType.ToLower()
               Case "start"
                  result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
               Case "end"
                  result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
            End Select
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Cones read up to two diameters, up to three angles and a length.
   ''' </summary>
   Private Function MMSPlannerReadFeatureCone(ByVal pobjNode As XmlNode) As MMSFeatureCONE

      Dim result As MMSFeatureCONE = Nothing

      Try
         'Cone.
         '  Point,Vector1, Vector 2 (Axis), 
         '	Dia, Diameter, Angle.
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureCONE
            ' Diameter order matters: the first diameter child is stored as MINOR_DIAM and the
            ' second as MAJOR_DIAM.
            Dim objNodeList As XmlNodeList = pobjNode.SelectNodes("diameter")
            If objNodeList.Count > 0 Then
               result.MINOR_DIAM = MMSPlannerGetNodeAttribute(objNodeList.Item(0), "value")
            End If
            If objNodeList.Count > 1 Then
               result.MAJOR_DIAM = MMSPlannerGetNodeAttribute(objNodeList.Item(1), "value")
            End If
            '
            '   Angle:
            '
            Dim objNode As XmlNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 0)
            ' Unlike cylinder and sphere, an angle without a type attribute fills the plain Angle
            ' field, so a cone can carry a half-angle as well as start and end angles.
            Dim strType As String = MMSPlannerGetNodeAttribute(objNode, "type")
            ' A missing third angle node also lands here, because the helper returns "" for
            ' Nothing; that writes an empty string into Angle, so a typed-less angle in an earlier
            ' slot is overwritten when fewer than three angles exist.
            If String.IsNullOrEmpty(strType) Then
               result.Angle = MMSPlannerGetNodeAttribute(objNode, "value")
            Else
               Select Case strType.ToLower()
                  Case "start"
                     result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
                  Case "end"
                     result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
               End Select
            End If
            ' Second and third angle slots repeat the same rules; later slots win when two angles
            ' share a type.
            objNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 1)
            strType = MMSPlannerGetNodeAttribute(objNode, "type")
            If String.IsNullOrEmpty(strType) Then
               result.Angle = MMSPlannerGetNodeAttribute(objNode, "value")
            Else
               Select Case strType.ToLower()
                  Case "start"
                     result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
                  Case "end"
                     result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
               End Select
            End If
            objNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 2)
            strType = MMSPlannerGetNodeAttribute(objNode, "type")
            If String.IsNullOrEmpty(strType) Then
               result.Angle = MMSPlannerGetNodeAttribute(objNode, "value")
            Else
               Select Case strType.ToLower()
                  Case "start"
                     result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
                  Case "end"
                     result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
               End Select
            End If
            '   LENGTH:
            objNode = pobjNode.SelectSingleNode("length")
            ' Cone length is read from a length child after all angles have been processed.
            result.LENGTH = MMSPlannerGetNodeAttribute(objNode, "value")

         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Spheres read one diameter and up to two start or end angles, using the same rules as the
   ''' cylinder reader.
   ''' </summary>
   Private Function MMSPlannerReadFeatureSphere(ByVal pobjNode As XmlNode) As MMSFeatureSphere

      Dim result As MMSFeatureSphere = Nothing

      Try
         'Sphere.
         '  Point, Vector1(1st), Vector 2( 2nd), 
         '	Dia, Diameter, Angle (first, second).
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureSphere
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("diameter")
            result.Diameter = MMSPlannerGetNodeAttribute(objNode, "value")

            ' As for cylinders, an angle with no type or an unknown type is dropped here.
            objNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 0)
            Dim strType As String = MMSPlannerGetNodeAttribute(objNode, "type")
            Select Case strType.ToLower()
               Case "start"
                  result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
               Case "end"
                  result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
            End Select
            objNode = MMSPlannerGetFeatureNode(pobjNode, "angle", "Angle", 1)
            strType = MMSPlannerGetNodeAttribute(objNode, "type")
            Select Case strType.ToLower()
               Case "start"
                  result.AngleStart = MMSPlannerGetNodeAttribute(objNode, "value")
               Case "end"
                  result.AngleEnd = MMSPlannerGetNodeAttribute(objNode, "value")
            End Select
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Edge scans take only a spacing value; their points and vector were read by the caller.
   ''' </summary>
   Private Function MMSPlannerReadFeatureEdgeScan(ByVal pobjNode As XmlNode) As MMSFeatureSCAN

      Dim result As MMSFeatureSCAN = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureSCAN
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("spacing")
            result.Spacing = MMSPlannerGetNodeAttribute(objNode, "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Same layout as the edge scan reader; the two are kept apart only by the caller's Type.
   ''' </summary>
   Private Function MMSPlannerReadFeature3DScan(ByVal pobjNode As XmlNode) As MMSFeatureSCAN

      Dim result As MMSFeatureSCAN = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureSCAN
            Dim objNode As XmlNode = pobjNode.SelectSingleNode("spacing")
            result.Spacing = MMSPlannerGetNodeAttribute(objNode, "value")
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Turns the feature's children into scan points by taking them in pairs; each pair fills one
   ''' point and one vector in either order.
   ''' </summary>
   Private Function MMSPlannerReadFeatureFreeformScan(ByVal pobjNode As XmlNode) As MMSFeatureSCAN

      Dim result As MMSFeatureSCAN = Nothing

      Try
         If pobjNode Is Nothing = False Then
            result = New MMSFeatureSCAN
            ' The list is created up front, so a freeform scan with no children yields an empty
            ' ScanPoints list, not Nothing.
            result.ScanPoints = New List(Of MMSFeatureScanPoint)
            ' Step 2 walks pair starts: with children point, vector, point, vector the loop runs
            ' for indexes 0 and 2 and produces two scan points.
            For intIndex As Integer = 0 To pobjNode.ChildNodes.Count() - 1 Step 2
               Dim objScanPoint As New MMSFeatureScanPoint
               Dim objNode As XmlNode = pobjNode.ChildNodes.Item(intIndex)
               ' Names are compared exactly; a child that is neither "point" nor "vector" leaves
               ' that half of the scan point unset.
               If objNode.Name = "point" Then
                  objScanPoint.Point = MMSPlannerReadFeaturePoint(objNode)
               ElseIf objNode.Name = "vector" Then
                  objScanPoint.Vector = MMSPlannerReadFeatureVector(objNode)
               End If
               ' The partner of each pair is the next sibling in ChildNodes.
               objNode = pobjNode.ChildNodes.Item(intIndex + 1)
               If objNode.Name = "point" Then
                  objScanPoint.Point = MMSPlannerReadFeaturePoint(objNode)
               ElseIf objNode.Name = "vector" Then
                  objScanPoint.Vector = MMSPlannerReadFeatureVector(objNode)
               End If
               ' The scan point is added even if one of its halves was not recognised.
               result.ScanPoints.Add(objScanPoint)
            Next
         End If

      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Always returns a new MMSFeatureGeneric; the node argument is not read.
   ''' </summary>
   Private Function MMSPlannerReadFeatureGeneric(ByVal pobjNode As XmlNode) As MMSFeatureGeneric

      Dim result As MMSFeatureGeneric = Nothing

      Try
         result = New MMSFeatureGeneric

      Catch ex As Exception

      End Try


      Return result

   End Function

   ''' <summary>
   ''' Collects the value attribute of each featureId child of a set feature, in document order.
   ''' </summary>
   Private Function MMSPlannerReadFeatureSet(ByVal pobjNode As XmlNode) As List(Of String)
      ' Left as Nothing until the first featureId is seen, so a set with no members gives Nothing
      ' rather than an empty list.
      Dim result As List(Of String) = Nothing

      Dim objNodeList As XmlNodeList = pobjNode.SelectNodes("featureId")

      For Each objFeatureIdNode As XmlNode In objNodeList
         If result Is Nothing Then
            result = New List(Of String)
         End If
         result.Add(MMSPlannerGetNodeAttribute(objFeatureIdNode, "value"))
      Next
      Return result
   End Function

   ''' <summary>
   ''' Each datum is read from name and featureId attributes on the datum element plus an optional
   ''' guid child.
   ''' </summary>
   Private Function MMSPlannerReadDatums(ByVal pobjNodeList As XmlNodeList) As List(Of MMSDatum)

      Dim result As List(Of MMSDatum) = Nothing
      Dim objNode As XmlNode = Nothing

      Try
         ' Created before the loop, so zero datum elements give an empty list.
         result = New List(Of MMSDatum)
         For Each objDatumNode As XmlNode In pobjNodeList
            Dim objDatum As New MMSDatum
            objDatum.Name = MMSPlannerGetNodeAttribute(objDatumNode, "name")
            ' Here featureId is an attribute of the datum element; dimensions instead use
            ' featureId child elements.
            objDatum.FeatureLabel = MMSPlannerGetNodeAttribute(objDatumNode, "featureId")
            objNode = MMSPlannerGetFeatureNode(objDatumNode, "guid")
            If objNode IsNot Nothing Then
               objDatum.DatumUID = MMSPlannerGetNodeAttribute(objNode, "value")
            End If
            result.Add(objDatum)
         Next

      Catch ex As Exception
         Throw New Exception("Failed to parse Datum nodes: " & ex.Message)
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Parses each dimension element and keeps only those that produced an object; unsupported types
   ''' are dropped.
   ''' </summary>
   Private Function MMSPlannerReadDimensions(ByVal pobjNodeList As XmlNodeList) As List(Of MMSDimension)

      ' Stays Nothing when there are no dimension elements; once any element exists the list is
      ' created, even if every dimension in it is skipped.
      Dim result As List(Of MMSDimension) = Nothing
      Dim objDimension As MMSDimension

      Try
         For Each objNode As XmlNode In pobjNodeList
            objDimension = MMSPlannerReadDimension(objNode)
            If result Is Nothing Then
               result = New List(Of MMSDimension)
            End If
            If objDimension IsNot Nothing Then
               result.Add(objDimension)
            End If
         Next
      Catch ex As Exception
         Throw ex
      End Try
      Return result

   End Function

   ''' <summary>
   ''' Chooses a reader from the type attribute, then adds the optional guid to whatever was built.
   ''' </summary>
   Private Function MMSPlannerReadDimension(ByVal pobjNode As XmlNode) As MMSDimension
      Dim result As MMSDimension = Nothing
      Dim objNode As XmlNode = Nothing
      Dim strType As String = String.Empty
      Try

         '   Switch based on the Dimension Type to populate the data structure.
         '   Base dimension properties are the same for ALL Dimension types -
         '   so deal with those first.  Then, based on dimensionType, populate the
         '   relevent structures.

         '   Get the dimension type then parse into the proper structure:
         strType = MMSPlannerGetNodeAttribute(pobjNode, "type")
         ' Lowercasing makes the type match case-insensitive: "Position" and "POSITION" both reach
         ' the geometric tolerance reader.
         Select Case strType.ToLower()
            Case "angle"
               result = MMSPlannerReadDimensionANGLE(pobjNode)
            ' These geometric tolerance kinds share one layout, with datum references, a diameter
            ' symbol and a material modifier, so they all go to the same reader.
            Case "angularity", "circularity", "coaxiality", "concentricity", "cylindricity", "parallelism", "perpendicularity",
                  "position", "lineprofile", "surfaceprofile", "circularrunout", "totalrunout", "straightness", "symmetry"
               result = MMSPlannerReadDimensionARITIES(pobjNode)
            Case "distance"
               result = MMSPlannerReadDimensionDISTANCE(pobjNode)
            Case "location"
               result = MMSPlannerReadDimensionLOCATION(pobjNode)
            ' An unknown type leaves result as Nothing, and the caller then skips it.
            Case Else
               '   Unhandled:
               System.Diagnostics.Debug.Print("Unhandled dimension type: " & strType)
         End Select

         '   Other Dimension Information (GUID for dimension, etc.):
         If result IsNot Nothing Then
            ' The guid is looked up only for a dimension that was built, so unsupported types do
            ' not read it.
            objNode = MMSPlannerGetFeatureNode(pobjNode, "guid")
            If objNode IsNot Nothing Then
               result.DimensionUID = MMSPlannerGetNodeAttribute(objNode, "value")
            End If
         End If
      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Builds the part shared by angle, geometric tolerance and distance dimensions: id, type, up to
   ''' four feature ids and plus and minus tolerances.
   ''' </summary>
   Private Function MMSPlannerReadDimensionBase(ByVal pobjNode As XmlNode) As MMSDimension

      Dim result As MMSDimension = New MMSDimension
      Dim objNode As XmlNode = Nothing

      '   Common Parameters to EVERY dimension:
      result.Label = MMSPlannerGetNodeAttribute(pobjNode, "id")
      ' DimensionType keeps the original casing of the attribute, not the lowercased copy used for
      ' dispatch.
      result.DimensionType = MMSPlannerGetNodeAttribute(pobjNode, "type")

      '   All dimensions have featureIds
      Dim objNodeList As XmlNodeList = pobjNode.SelectNodes("featureId")
      ' Feature ids are taken by position: the first featureId child fills FeatureId1, and so on;
      ' a fifth or later one is ignored.
      If objNodeList.Count() > 0 Then
         result.FeatureId1 = MMSPlannerGetNodeAttribute(objNodeList.Item(0), "value")
      End If
      If objNodeList.Count() > 1 Then
         result.FeatureId2 = MMSPlannerGetNodeAttribute(objNodeList.Item(1), "value")
      End If
      If objNodeList.Count() > 2 Then
         result.FeatureId3 = MMSPlannerGetNodeAttribute(objNodeList.Item(2), "value")
      End If
      If objNodeList.Count() > 3 Then
         result.FeatureId4 = MMSPlannerGetNodeAttribute(objNodeList.Item(3), "value")
      End If

      '   All dimensions have tolerance values - PTol, MTol
      objNode = pobjNode.SelectSingleNode("PTol")
      ' Tolerances come from PTol and MTol children, with exact-case names; either missing gives
      ' an empty string.
      result.plus_tol = MMSPlannerGetNodeAttribute(objNode, "value")
      objNode = pobjNode.SelectSingleNode("MTol")
      result.minus_tol = MMSPlannerGetNodeAttribute(objNode, "value")

      Return result
   End Function

   ''' <summary>
   ''' Adds the angle-specific relationship and type, each read from the value attribute of a child
   ''' element.
   ''' </summary>
   Private Function MMSPlannerReadDimensionANGLE(ByVal pobjNode As XmlNode) As MMSDimension

      Dim result As MMSDimension = Nothing
      Dim objNode As XmlNode = Nothing

      result = MMSPlannerReadDimensionBase(pobjNode)
      result.ANGLE = New MMSDimension_ANGLE
      objNode = pobjNode.SelectSingleNode("relationship")
      result.ANGLE.Relationship = MMSPlannerGetNodeAttribute(objNode, "value")
      ' This "type" is a child element, separate from the type attribute on the dimension element
      ' used for dispatch.
      objNode = pobjNode.SelectSingleNode("type")
      result.ANGLE.type = MMSPlannerGetNodeAttribute(objNode, "value")

      Return result

   End Function

   ''' <summary>
   ''' Base fields plus up to three datum references, a diameter symbol and a material modifier.
   ''' </summary>
   Private Function MMSPlannerReadDimensionARITIES(ByVal pobjNode As XmlNode) As MMSDimension

      Dim result As MMSDimension = Nothing
      Dim objNodeList As XmlNodeList = Nothing
      Dim objNode As XmlNode = Nothing

      result = MMSPlannerReadDimensionBase(pobjNode)
      '   Angularity type of Dimensions:
      '      Angularity, Circularity, Concentricity, Cylindricity, Perpendicularity, Straightness,                No tolerance:. datumReference, 
      '      Diameter and materialModifier(nohanging; has a value or mS)
      '      Coaxiality, Parallelism, Position: have datumReference and materialModifier(nohanging; has a value or mS),
      '      Lineprofile, Surfaceprofile:PTol and MTol are runs thru a parse/formatter for these values, Symmetry, Has PTol and MTol
      '      CircularRunout, TotalRunout: 
      '      Factors to consider in the Dimension Parsing:
      '         have values (true for most) and don't have substructures
      '         have some form of datum reference (most and will be different in M-Connect and QIF
      '         Don't have AdditionalAxis (defined only for location-to-size but that remains open)

      result.ARITY = New MMSDimension_ALITY
      '
      '   Datum Reference:
      '
      objNodeList = pobjNode.SelectNodes("datumReference")
      ' Datum references are taken in document order into slots 1 to 3; extra ones are ignored and
      ' missing ones leave their slot unset.
      If objNodeList.Count > 0 Then
         result.ARITY.DatumReference1 = MMSPlannerReadDimensionDatumReference(objNodeList.Item(0))
      End If
      If objNodeList.Count > 1 Then
         result.ARITY.DatumReference2 = MMSPlannerReadDimensionDatumReference(objNodeList.Item(1))
      End If
      If objNodeList.Count > 2 Then
         result.ARITY.DatumReference3 = MMSPlannerReadDimensionDatumReference(objNodeList.Item(2))
      End If
      'DiameterSymbol
      objNode = pobjNode.SelectSingleNode("diameterSymbol")
      ' Diameter symbol and material modifier are kept as raw strings; missing elements give empty
      ' strings.
      result.ARITY.DiameterSymbol = MMSPlannerGetNodeAttribute(objNode, "value")
      'MaterialModifier
      objNode = pobjNode.SelectSingleNode("materialModifier")
      result.ARITY.MaterialModifier = MMSPlannerGetNodeAttribute(objNode, "value")

      Return result

   End Function

   ''' <summary>
   ''' Reads the datum name from the reference's name attribute and its own material modifier from a
   ''' nested element.
   ''' </summary>
   Private Function MMSPlannerReadDimensionDatumReference(ByVal pobjNode As XmlNode) As MMSDatumReference

      Dim result As MMSDatumReference = Nothing
      result = New MMSDatumReference
      result.DatumName = MMSPlannerGetNodeAttribute(pobjNode, "name")
      ' A Nothing result from SelectSingleNode is accepted, because the helper returns "" for a
      ' Nothing node.
      result.MaterialModifier = MMSPlannerGetNodeAttribute(pobjNode.SelectSingleNode("materialModifier"), "value")

      Return result

   End Function

   ''' <summary>
   ''' Base fields plus distance-specific type, relationship, radius type, diameter symbol and
   ''' material modifier, each from a child's value attribute.
   ''' </summary>
   Private Function MMSPlannerReadDimensionDISTANCE(ByVal pobjNode As XmlNode) As MMSDimension

      Dim result As MMSDimension = Nothing
      Dim objNode As XmlNode = Nothing

      result = MMSPlannerReadDimensionBase(pobjNode)
      result.DISTANCE = New MMSDimension_DISTANCE
      'Type
      'vertical, horizontal,
      objNode = pobjNode.SelectSingleNode("type")
      ' As with the angle reader, this type comes from a type child element, not the dispatch
      ' attribute.
      result.DISTANCE.type = MMSPlannerGetNodeAttribute(objNode, "value")
      'Relationship type of Dimensions:
      objNode = pobjNode.SelectSingleNode("relationship")
      result.DISTANCE.Relationship = MMSPlannerGetNodeAttribute(objNode, "value")
      'RadiusType
      'Diameter, Radius, None .
      objNode = pobjNode.SelectSingleNode("radiusType")
      ' radiusType is stored as given; nothing here restricts it to specific values.
      result.DISTANCE.RadiusType = MMSPlannerGetNodeAttribute(objNode, "value")
      'DiameterSymbol
      objNode = pobjNode.SelectSingleNode("diameterSymbol")
      result.DISTANCE.DiameterSymbol = MMSPlannerGetNodeAttribute(objNode, "value")
      'MaterialModifier
      objNode = pobjNode.SelectSingleNode("materialModifier")
      result.DISTANCE.MaterialModifier = MMSPlannerGetNodeAttribute(objNode, "value")

      Return result

   End Function

   ''' <summary>
   ''' Location dimensions do not use the shared base reader: they read only the first featureId,
   ''' and their tolerances come from an AUTO axis element when one exists.
   ''' </summary>
   Private Function MMSPlannerReadDimensionLOCATION(ByVal pobjNode As XmlNode) As MMSDimension

      Dim result As MMSDimension = Nothing
      Dim objNode As XmlNode = Nothing

      Try
         '   Common Attributes:
         result = New MMSDimension
         ' Id and type are read the same way as in the base reader.
         result.Label = MMSPlannerGetNodeAttribute(pobjNode, "id")
         result.DimensionType = MMSPlannerGetNodeAttribute(pobjNode, "type")
         '
         '   Feature IDs:
         '             featureId1 = feature to be positioned
         '             featureId2 = id of Datum Feature (if any)
         '
         objNode = pobjNode.SelectSingleNode("featureId")
         ' Only the first featureId child is read, so FeatureId2 to FeatureId4 stay unset for
         ' location dimensions.
         result.FeatureId1 = MMSPlannerGetNodeAttribute(objNode, "value")

         ' The location sub-object is always created, so later code can read LOCATION without a
         ' null check for this dimension type.
         result.LOCATION = New MMSDimension_LOCATION

         '            a. Axis: value = "AUTO" = Symmetry constraint 
         '                     value = "A,B,C"= List of Axis Info, name, PTol, MTol
         '                  All other values should NOT be present (i.e. diamSym, matlmodifier..)
         '            b. Offset Plns: value = "A - planeOffset ,P-val,M-val;B - planeOffset ,P-val,M-val; C - planeOffset ,P-val,M-val  
         '                     Axis3 is Z and that can denote a plane offset.  Distance != plane offset but a separate item.  
         '                     Distance is the length of a line from one point to another thru which the location is measured.  
         '                     Distance may include a plane offset, angle and center line offset.  I believe we need to add 
         '                           all these attributes to the model.
         '            Distance = the length of a line from one point to another - may include a plane offset, angle and center line offset.
         '            c. Angle
         '            x and y: center line offsets. In an XY plane (any 2 are orthogonal) to (actually it goes thru) the Z 
         '            are the planeOffset, the x and Y offset.
         '                  and not be present
         '
         '            Handle both Auto and the generic method of storing axis information:
         Dim objAUTONode As XmlNode = pobjNode.SelectSingleNode("axis[@value = 'AUTO']")
         ' The XPath matches an axis element whose value attribute is exactly "AUTO"; comparison
         ' is case-sensitive, so "auto" takes the other branch.
         If objAUTONode IsNot Nothing Then
            ' In AUTO mode the axis's own MTol and PTol become the dimension-level tolerances and
            ' AdditionalAxis is left unset.
            result.minus_tol = MMSPlannerGetNodeAttribute(objAUTONode.SelectSingleNode("MTol"), "value")
            result.plus_tol = MMSPlannerGetNodeAttribute(objAUTONode.SelectSingleNode("PTol"), "value")
            ' location_type is set only in AUTO mode; the per-axis branch leaves it at its
            ' default.
            result.LOCATION.location_type = "AUTO"
         Else
            '   This is handled when a substructure exists:
            result.LOCATION.AdditionalAxis = MMSPlannerReadDimensionLOCATIONAxis(pobjNode)
         End If
      Catch ex As Exception
         Throw New Exception("Failed to parse node: " & pobjNode.OuterXml())
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Flattens every axis child into one string of "value,PTol,MTol" entries joined by semicolons;
   ''' no axis children give an empty string.
   ''' </summary>
   Private Function MMSPlannerReadDimensionLOCATIONAxis(ByVal pobjNode As XmlNode) As String
      Dim result As String = String.Empty
      Dim objNodeList As XmlNodeList = pobjNode.SelectNodes("axis")
      For Each objNode As XmlNode In objNodeList
         ' Missing parts become empty fields: an axis with value "A" and MTol 0.2 but no PTol
         ' gives "A,,0.2".
         Dim strValue As String = MMSPlannerGetNodeAttribute(objNode, "value") & "," & MMSPlannerGetNodeAttribute(objNode.SelectSingleNode("PTol"), "value") & "," & MMSPlannerGetNodeAttribute(objNode.SelectSingleNode("MTol"), "value")
         ' The separator goes only between entries. Example: axes A (PTol 0.1, MTol 0.2) and B
         ' (PTol 0.3, MTol 0.4) give "A,0.1,0.2;B,0.3,0.4".
         If String.IsNullOrEmpty(result) Then
            result = strValue
         Else
            result = result & ";" & strValue
         End If
      Next

      ' Entries follow document order of the axis elements, which is the order readers of
      ' AdditionalAxis will see.
      Return result
   End Function

End Class
End Namespace
