' Stand-in for the hidden string table of the VB part (TRpiHIALouWYIDgq8N.j0pCsdL8KflkZy807d). It
' decodes nothing and holds no text of the program: each string call returns a marker made from its
' id ("s" & id), so different ids stay different; the boolean call returns, for each id, the value
' under which the License method that asks it does its work rather than leaving early.
Namespace TRpiHIALouWYIDgq8N
    Public Class j0pCsdL8KflkZy807d
        Public Shared Function vtuKEDT2DS(ByVal id As Integer) As String
            Return "s" & id
        End Function

        Public Shared Function dwkKidGPBa(ByVal id As Integer) As Boolean
            Select Case id
                Case 12, 32, 36
                    Return False
                Case Else
                    Return True
            End Select
        End Function
    End Class
End Namespace
