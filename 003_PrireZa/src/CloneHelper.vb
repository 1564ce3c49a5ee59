Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Reflection

''' <summary>
''' helper class to clone Freezable object
''' </summary>
Module CloneHelper

    ''' <summary>
    ''' clone a freezable object
    ''' </summary>
    Public Function Clone(Of t)(ByVal block As t) As Object
        Return CType(DeepClone(block), t)
    End Function

    ''' <summary>
    ''' deepcopy object clone
    ''' </summary>
    Private Function DeepClone(Obj As Object) As Object
        If Obj Is Nothing Then Return Nothing
        'some type can't be used Activator.CreateInstance(...)
        If Obj.GetType = GetType(ResourceDictionary) OrElse Obj.GetType = GetType(Style) Then Return Nothing
        'value type or string
        If Obj.GetType.IsValueType OrElse Obj.GetType = GetType(Cursor) OrElse Obj.GetType = GetType(XmlLanguage) Then Return Obj
        'call it's clone method
        Dim objClone = TryCast(Obj, System.ICloneable)
        If objClone IsNot Nothing Then Return objClone.Clone()

        Dim objType = Obj.GetType
        Dim ret = Activator.CreateInstance(objType)

        Dim setDpValue = New HashSet(Of String)()

        Dim sourceDobj = TryCast(Obj, DependencyObject)
        Dim targetDobj = TryCast(ret, DependencyObject)

        If sourceDobj IsNot Nothing AndAlso targetDobj IsNot Nothing Then
            Dim localEnumerator = sourceDobj.GetLocalValueEnumerator()
            While localEnumerator.MoveNext()
                Dim dp = localEnumerator.Current.Property
                If Not dp.ReadOnly Then
                    targetDobj.SetValue(dp, sourceDobj.GetValue(dp))
                    setDpValue.Add(dp.Name)
                End If
            End While
        End If

        For Each pi As PropertyInfo In objType.GetProperties(BindingFlags.Instance Or BindingFlags.[Public] Or BindingFlags.FlattenHierarchy)
            If pi.CanRead AndAlso Not setDpValue.Contains(pi.Name) AndAlso
                Not IsDependencyProperty(sourceDobj, pi) AndAlso pi.Name <> "Item" Then
                Dim sourceValue = pi.GetValue(Obj, Nothing)

                If pi.CanWrite Then
                    pi.SetValue(ret, DeepClone(sourceValue), Nothing) 'when property is dependency property, WPF will call freeze and make the clone object can't be modified
                Else
                    'if the set is null,the get objec will return null. In this case, try to copy items
                    If pi.PropertyType.GetInterfaces().Contains(GetType(System.Collections.IList)) Then
                        Dim sourceList = TryCast(sourceValue, System.Collections.IList)
                        Dim targetList = TryCast(pi.GetValue(ret, Nothing), System.Collections.IList)

                        If sourceList IsNot Nothing AndAlso targetList IsNot Nothing Then
                            For Each obj2 In sourceList
                                targetList.Add(DeepClone(obj2))
                            Next
                        End If
                    End If
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' check if the property is a DependencyProperty
    ''' </summary>
    Private Function IsDependencyProperty(dobj As DependencyObject, pi As PropertyInfo) As Boolean
        If dobj IsNot Nothing Then
            Dim depProP As PropertyInfo = dobj.GetType().GetProperty(pi.Name & "Property", BindingFlags.Static Or BindingFlags.[Public] Or BindingFlags.FlattenHierarchy)
            If depProP IsNot Nothing AndAlso depProP.PropertyType = GetType(DependencyProperty) Then
                Return True
            End If

            Dim depProF As FieldInfo = dobj.GetType().GetField(pi.Name & "Property", BindingFlags.Static Or BindingFlags.[Public] Or BindingFlags.FlattenHierarchy)
            If depProF IsNot Nothing AndAlso depProF.FieldType = GetType(DependencyProperty) AndAlso depProF.IsInitOnly AndAlso depProF.IsStatic Then
                Return True
            End If
        End If
        Return False
    End Function
End Module
