' Names the tblHoliday table and its single column, dDayOff.
Option Strict Off

Public Structure tblHoliday
    Public Shared ReadOnly tableName As String = "tblHoliday"
    Public Shared ReadOnly dDayOff As String = "dDayOff"
End Structure
