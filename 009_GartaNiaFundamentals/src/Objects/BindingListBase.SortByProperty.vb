Namespace Objects
  Partial Public MustInherit Class BindingListBase(Of T)

    ''' <summary>
    ''' Sorts the items by the value of their property propertyName (texts ignoring case, in the
    ''' current culture); items of equal value keep their order. One Reset is raised afterwards.
    ''' </summary>
    Public Overloads Sub Sort(ByVal propertyName As String, ByVal direction As System.ComponentModel.ListSortDirection)
      Dim prop As System.Reflection.PropertyInfo = GetType(T).GetProperty(propertyName)
      If prop Is Nothing Then Throw New ArgumentException(String.Format("{0} has no property {1}", GetType(T).Name, propertyName), "propertyName")
      Dim textComparer As New System.Collections.CaseInsensitiveComparer(Globalization.CultureInfo.CurrentCulture)
      Dim keyComparer As IComparer(Of Object) = System.Collections.Generic.Comparer(Of Object).Create(Function(a As Object, b As Object) textComparer.Compare(a, b))
      Dim keyOf As Func(Of T, Object) = Function(item As T) If(item Is Nothing, Nothing, prop.GetValue(item, Nothing))
      Dim sorted As List(Of T)
      If direction = System.ComponentModel.ListSortDirection.Descending Then
        sorted = Me.OrderByDescending(Of Object)(keyOf, keyComparer).ToList()
      Else
        sorted = Me.OrderBy(Of Object)(keyOf, keyComparer).ToList()
      End If
      Dim raise As Boolean = Me.RaiseListChangedEvents
      Me.RaiseListChangedEvents = False
      Try
        Me.ClearItems()
        For Each item As T In sorted
          Me.Add(item)
        Next
      Finally
        Me.RaiseListChangedEvents = raise
      End Try
      Me.ResetBindings()
    End Sub

  End Class
End Namespace
