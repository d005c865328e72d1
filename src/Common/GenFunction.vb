Namespace DatamateFx40.Common

    ''' <summary>
    ''' Helpers for pages; each acts on the current request or on the page it is given.
    ''' </summary>
    Public Class GenFunction

        'Sends a visitor with no signed-in user to the sign-in page, to come back to this URL.
        Public Sub CheckSession()
            Dim oContext As HttpContext = HttpContext.Current
            If oContext.Session("UserName") Is Nothing Then
                ' Redirect ends the current request, so the caller's later code does not run; the
                ' raw URL keeps its query string for the way back.
                oContext.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(oContext.Request.RawUrl))
            End If
        End Sub

        Public Sub RunScript(oPage As Page, Script As String, Optional addScriptTag As Boolean = False)
            If addScriptTag Then
                Script = "$(document).ready(function() {   " & Script & "});"
            End If
            ' A new Guid key for each call keeps every block distinct, so several scripts in one
            ' request all render and none is dropped.
            ScriptManager.RegisterClientScriptBlock(oPage, oPage.GetType(), Guid.NewGuid().ToString(), Script, True)
        End Sub

        Public Function ConvertToDate(sDate As String, ByRef dtResult As Date, sFormat As String) As Boolean
            ' The text must match sFormat exactly under the invariant culture; on failure this
            ' returns False and dtResult is Date.MinValue.
            Return Date.TryParseExact(sDate, sFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtResult)
        End Function

    End Class

End Namespace
