' Stand-in for Enterprise Library's validation block, with self-validation as its one way to
' declare rules: a class marked HasSelfValidation has methods marked SelfValidation that take
' the ValidationResults and add what they find.
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace Microsoft.Practices.EnterpriseLibrary.Validation

    Public Class ValidationResult
        ''' <summary>
        ''' Only a message is kept in this stub; Enterprise Library's ValidationResult also carries
        ''' the target, key, tag and validator.
        ''' </summary>
        Public Sub New(message As String)
            Me.Message = message
        End Sub

        Public ReadOnly Property Message As String
    End Class

    Public Class ValidationResults
        Implements IEnumerable(Of ValidationResult)

        Private ReadOnly _results As New List(Of ValidationResult)

        Public ReadOnly Property IsValid As Boolean
            Get
                Return _results.Count = 0
            End Get
        End Property

        Public Sub AddResult(result As ValidationResult)
            _results.Add(result)
        End Sub

        Public Sub AddAllResults(results As IEnumerable(Of ValidationResult))
            _results.AddRange(results)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class Validation
        Private Sub New()
        End Sub

        ''' <summary>Runs the self-validation methods that T declares on the target.</summary>
        Public Shared Function Validate(Of T)(target As T) As ValidationResults
            Dim results As New ValidationResults()
            If GetType(T).IsDefined(GetType(HasSelfValidationAttribute), True) Then
                For Each method In GetType(T).GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                    If method.IsDefined(GetType(SelfValidationAttribute), True) Then method.Invoke(target, {results})
                Next
            End If
            Return results
        End Function
    End Class

End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.Validation.Validators

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class HasSelfValidationAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class SelfValidationAttribute
        Inherits Attribute
    End Class

End Namespace
