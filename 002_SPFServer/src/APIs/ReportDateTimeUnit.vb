' Report time units, numbered 0 to 3 from day to year.
Namespace APIs

Public Enum ReportDateTimeUnit
    PerDay = 0
    PerWeek = 1
    PerMonth = 2
    PerYear = 3
End Enum

End Namespace
