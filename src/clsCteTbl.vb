''' <summary>
''' Constants of the tables, by table.
''' </summary>
Public Class clsCteTbl

    Public Class ADMUserMst

        ''' <summary>
        ''' Values of ADM.iCompetence as ADMlinkADR_Search checks them (the same numbers as the
        ''' other ADMlinkADR pages check).
        ''' </summary>
        Public Enum Competence As Integer
            SuperAdmin = 0
            Admin = 1
            OutSide = 2
            KanriUser = 4
            EndUser = 5
        End Enum

    End Class

End Class
