Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>
    ''' Has no members and serves only as Retrieve's argument.
    ''' </summary>
    Public Class Criteria
    End Class

End Namespace
