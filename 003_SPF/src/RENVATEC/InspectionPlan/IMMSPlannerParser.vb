' Contract for reading a planner file into an MMSPlannerContainer.
Imports RENVATEC.InspectionPlan

Namespace RENVATEC.InspectionPlan
Public Interface IMMSPlannerParser
  Function MMSPlannerReadFile() As MMSPlannerContainer

End Interface
End Namespace
