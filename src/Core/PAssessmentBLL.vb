Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core

    'sCriteria arguments are SQL conditions built by the caller (" AND A.SR_CODE ='..' ") and are appended as given.
    Public Class PAssessmentBLL

        Public Function GetAllSurgerysDT(sCriteria As String) As DataTable
            Return GetDataTable("SELECT A.SR_CODE, A.SRC_DESC FROM SURGERY A WHERE 1=1 " & sCriteria & " ORDER BY A.SRC_DESC")
        End Function

        'sFields: the columns to select, all when empty.
        Public Function GetAdmissionReason(sFields As String, sCriteria As String) As DataTable
            Return GetDataTable("SELECT " & If(sFields = "", "*", sFields) & " FROM ADMISSIONREASON WHERE 1=1 " & sCriteria)
        End Function

        'sFields: the columns to select, all when empty; sOrderBy: the sort order, none when empty.
        Public Function GetRoomType(sFields As String, sCriteria As String, sOrderBy As String) As DataTable
            Return GetDataTable("SELECT " & If(sFields = "", "A.*", sFields) & " FROM ROOMCATEGORY A WHERE 1=1 " & sCriteria &
                                If(sOrderBy = "", "", " ORDER BY " & sOrderBy))
        End Function

        Public Function GetDiagnosis(sText As String) As DataTable
            Return GetDataTable("SELECT DG_CODE, DGC_DESC FROM DIAGNOSIS WHERE DGC_DESC ILIKE @text ORDER BY DGC_DESC LIMIT 20",
                                New NpgsqlParameter("text", "%" & sText & "%"))
        End Function

        'sDateCrit: " BETWEEN TO_DATE(..) AND TO_DATE(..) ", or " >= TO_DATE(..) " / " <= TO_DATE(..) ", on the discharge date; sSurgery: "'S1','S2'", bills with any of them.
        'An empty argument adds no condition.
        Public Function GetBillsForAssessment(sDateCrit As String, sSurgery As String, sAdmnReason As String, sRoomCat As String, sDiagCode As String) As DataTable
            Dim sSql As String = "SELECT I.PT_NO, I.IP_NO, I.ADMISSIONDATE, I.DISCHARGEDATE, A.RCC_DESC, D.DMN_NETAMT, D.DMN_SURGERY," &
                " D.OTSUPPLIES, D.INVESTIGATION, D.OTHERAMT FROM DISCHARGEBILL D JOIN IPADMISSION I ON I.IP_NO = D.IP_NO" &
                " LEFT JOIN ROOMCATEGORY A ON A.RC_CODE = I.RC_CODE WHERE 1=1 "
            If sDateCrit <> "" Then sSql &= " AND I.DISCHARGEDATE " & sDateCrit
            If sSurgery <> "" Then sSql &= " AND EXISTS (SELECT 1 FROM IPSURGERY S WHERE S.IP_NO = I.IP_NO AND S.SR_CODE IN (" & sSurgery & "))"
            If sAdmnReason <> "" Then sSql &= " AND I.RS_CODE = @reason"
            If sRoomCat <> "" Then sSql &= " AND I.RC_CODE = @roomcat"
            If sDiagCode <> "" Then sSql &= " AND I.DG_CODE = @diag"
            Return GetDataTable(sSql & " ORDER BY I.DISCHARGEDATE, I.IP_NO", New NpgsqlParameter("reason", sAdmnReason),
                                New NpgsqlParameter("roomcat", sRoomCat), New NpgsqlParameter("diag", sDiagCode))
        End Function

    End Class

End Namespace
