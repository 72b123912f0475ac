' Extends ViewModelBaseCommon with INotifyDataErrorInfo so that WPF can show validation errors per
' property. SetProperty assigns the value through the base class and then checks it against the
' property's DataAnnotations attributes, while SetFilenameProperty checks a file path instead.
' Either way the messages replace the stored list for that property name, or the entry is removed
' when the value is valid. ErrorsChanged is raised after every check, even when the result is
' unchanged.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace ViewModel


    Public Class ValidatableViewModelBase
        Inherits ViewModelBaseCommon
        Implements INotifyDataErrorInfo

        ''' <summary>
        ''' Holds an entry only for properties that currently fail, which lets HasErrors be a simple
        ''' count.
        ''' </summary>
        Private _errors As New Dictionary(Of String, List(Of String))
        Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged
        ''' <summary>
        ''' Returns Nothing for a Nothing name, which is the whole-object request, and for any
        ''' property without errors; no object-level errors are recorded.
        ''' </summary>
        Public Function GetErrors(propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
            If (propertyName IsNot Nothing AndAlso _errors.ContainsKey(propertyName)) Then
                Return _errors(propertyName)
            End If
            Return Nothing
        End Function

        Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
            Get
                Return _errors.Count() > 0
            End Get
        End Property

        ''' <summary>
        ''' Validation checks the incoming value and runs after every call, whether or not the base
        ''' changed the member.
        ''' </summary>
        Protected Overrides Sub SetProperty(Of T)(ByRef member As T, val As T, <CallerMemberName> Optional propertyName As String = Nothing)
            MyBase.SetProperty(member, val, propertyName)
            ValidateProperty(propertyName, val)
        End Sub

        Protected Sub SetFilenameProperty(Of T)(ByRef member As T, val As T, <CallerMemberName> Optional propertyName As String = Nothing)
            MyBase.SetProperty(member, val, propertyName)
            ValidatePropertyFilename(propertyName, val)
        End Sub

        Private Sub ValidateProperty(Of T)(propertyName As String, value As T)
            Dim results = New List(Of ValidationResult)()
            Dim context = New ValidationContext(Me)
            context.MemberName = propertyName
            ' The return value is not needed, because results receives one entry per failed
            ' attribute.
            Validator.TryValidateProperty(value, context, results)

            If results.Any() Then
                _errors(propertyName) = results.[Select](Function(c) c.ErrorMessage).ToList()
            Else
                _errors.Remove(propertyName)
            End If
            RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))
        End Sub
        ''' <summary>
        ''' Public, so a path can be checked again without setting the property.
        ''' </summary>
        Public Sub ValidatePropertyFilename(Of T)(propertyName As String, value As T)
            Dim results = New List(Of ValidationResult)()
            Dim context = New ValidationContext(Me)
            context.MemberName = propertyName

            ' An empty path is checked only by the property's validation attributes. A non-empty
            ' path is checked only for existence, so the attributes are skipped. A relative path
            ' resolves against the current directory, and a directory path counts as missing. A path
            ' that FileInfo rejects is reported with its message.
            If String.IsNullOrEmpty(value?.ToString) Then
                Validator.TryValidateProperty(value, context, results)
            Else
                Try
                    Dim file As New FileInfo(value.ToString)

                    If Not file.Exists Then
                        results.Add(New ValidationResult("File does not exist"))
                    End If
                Catch ex As Exception
                    results.Add(New ValidationResult(ex.Message))
                End Try
            End If
            If results.Any() Then
                _errors(propertyName) = results.[Select](Function(c) c.ErrorMessage).ToList()
            Else
                _errors.Remove(propertyName)
            End If

            RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))
        End Sub

    End Class
End Namespace
