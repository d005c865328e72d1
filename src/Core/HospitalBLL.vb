Imports Cylaza.Sysatro.CAS.Domain

Namespace Cylaza.Sysatro.CAS.Core

    Public Class HospitalBLL

        Public Function Retrieve(oCriteria As Criteria) As List(Of HospitalDto)
            Dim lstHospital As New List(Of HospitalDto)
            ' Builds one DTO for each HOSPITAL row, reading only its decimal setting; the bills
            ' page uses the first one to format amounts.
            For Each drRow As DataRow In GetDataTable("SELECT HP_DECIMAL FROM HOSPITAL").Rows
                lstHospital.Add(New HospitalDto With {.HospitalDecimal = CInt(drRow("HP_DECIMAL"))})
            Next
            Return lstHospital
        End Function

    End Class

End Namespace
