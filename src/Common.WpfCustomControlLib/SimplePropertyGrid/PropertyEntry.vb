' Wraps one property of a source object for an inline editor, exposing its metadata, current value
' and derived editor state: enabled and visible flags, spinner settings, item lists and commands.
' The constructor reads the DependsOn, VisibleWhen and items-source attributes once, subscribes to
' the source's PropertyChanged when the source supports it, and computes the initial enabled and
' visible state. Later source notifications go through OnSourcePropertyChanged, which re-raises
' Value changes and re-evaluates only the rules that name the changed property. Writes go through
' the Value setter, which converts the incoming value and uses a flag to suppress the source's
' echoed notification. Dispose is the only place the source handler is removed.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Input
Namespace SimplePropertyGrid
''' <summary>
''' Represents a single property shown inside the simple property grid.
''' Wraps the underlying <see cref="PropertyDescriptor"/> and surfaces everything the XAML inline editor
''' templates need to render a label + value editor.
''' </summary>
    Public NotInheritable Class PropertyEntry
        Implements INotifyPropertyChanged, IDisposable

        ''' <summary>
        ''' Target object for reading and writing the property, and also the object whose other
        ''' properties the dependency and visibility rules read.
        ''' </summary>
        Private ReadOnly _instance As Object
        Private ReadOnly _descriptor As PropertyDescriptor
        ''' <summary>
        ''' Attribute snapshots taken once in the constructor and never replaced, so the Count
        ''' checks in OnSourcePropertyChanged always see the same rule sets.
        ''' </summary>
        Private ReadOnly _dependencies As IReadOnlyList(Of DependsOnAttribute)
        Private ReadOnly _visibilityRules As IReadOnlyList(Of VisibleWhenAttribute)
        Private ReadOnly _itemsSourceAttribute As ItemsSourceAttribute
        ''' <summary>
        ''' Type instantiated to produce Items; Nothing means the property has no item list. It
        ''' comes from the local ItemsSourceAttribute or, failing that, from a same-named attribute
        ''' of another type found by reflection.
        ''' </summary>
        Private ReadOnly _itemsSourceType As Type
        ''' <summary>
        ''' Kept so Dispose can remove the same handler the constructor added; Nothing when the
        ''' instance has no change notifications, in which case IsEnabled and IsVisible keep their
        ''' constructor-time values.
        ''' </summary>
        Private ReadOnly _sourceNotify As INotifyPropertyChanged
        ''' <summary>
        ''' Both flags start True, so the constructor's first recompute raises a change only when a
        ''' rule evaluates to False.
        ''' </summary>
        Private _isEnabled As Boolean = True
        Private _isVisible As Boolean = True
        ''' <summary>
        ''' Cache for Items; Nothing means not yet built. RefreshLocalization clears it to force a
        ''' rebuild.
        ''' </summary>
        Private _items As IReadOnlyList(Of ItemDescriptor)
        Private _disposed As Boolean
        ''' <summary>
        ''' True only while the Value setter is inside SetValue, so the source's echo for this
        ''' property does not raise Value a second time; StepValue and ResetToDefault raise it
        ''' themselves afterwards.
        ''' </summary>
        Private _isWritingValue As Boolean
        ''' <summary>
        ''' Raised together with PropertyChanged for IsVisible, for listeners that want a plain
        ''' event instead of a property notification.
        ''' </summary>
        Public Event IsVisibleChanged As EventHandler

        ''' <summary>
        ''' Attribute fields are filled before subscribing and before the recompute calls, because
        ''' both the handler and the recompute methods read those lists.
        ''' </summary>
        Public Sub New(ByVal instance As Object, ByVal descriptor As PropertyDescriptor)

            If instance Is Nothing Then
                Throw New ArgumentNullException(NameOf(instance))
            End If

            If descriptor Is Nothing Then
                Throw New ArgumentNullException(NameOf(descriptor))
            End If

            _instance = instance
            _descriptor = descriptor
            ' ToList materialises the filtered attributes so later evaluations do not re-enumerate
            ' the attribute collection.
            _dependencies = descriptor.Attributes.OfType(Of DependsOnAttribute)().ToList()
            _visibilityRules = descriptor.Attributes.OfType(Of VisibleWhenAttribute)().ToList()
            _itemsSourceAttribute = descriptor.Attributes.OfType(Of ItemsSourceAttribute)().FirstOrDefault()
            If Not _itemsSourceAttribute Is Nothing Then
                _itemsSourceType = _itemsSourceAttribute.ItemsSourceType
            Else
                ' Used only when no local ItemsSourceAttribute is present; it may still return
                ' Nothing.
                _itemsSourceType = ResolveForeignItemsSourceType(descriptor)
            End If
            _sourceNotify = TryCast(instance, INotifyPropertyChanged)
            If Not _sourceNotify Is Nothing Then
                AddHandler _sourceNotify.PropertyChanged, AddressOf OnSourcePropertyChanged
            End If
            ' Evaluates rules against the source's current values; no one can be subscribed yet,
            ' so any change event raised here reaches no handler.
            RecomputeIsEnabled()
            RecomputeIsVisible()
        End Sub

        Public ReadOnly Property Instance() As Object
            Get
                Return _instance
            End Get
        End Property

        Public ReadOnly Property Descriptor() As PropertyDescriptor
            Get
                Return _descriptor
            End Get
        End Property

        ''' <summary>The property name as declared on the source object.</summary>
        Public ReadOnly Property PropertyName() As String
            Get
                Return _descriptor.Name
            End Get
        End Property

        ''' <summary>The declared property type.</summary>
        Public ReadOnly Property PropertyType() As Type
            Get
                Return _descriptor.PropertyType
            End Get
        End Property

        ''' <summary>
        ''' Human-readable display name. Honours <c>DisplayName</c> attributes and falls back
        ''' to the raw property name.
        ''' </summary>
        Public ReadOnly Property DisplayName() As String
            Get
                ' An empty display name falls back to the raw name just like a null one does.
                If Not String.IsNullOrEmpty(_descriptor.DisplayName) Then
                    Return _descriptor.DisplayName
                End If
                Return _descriptor.Name
            End Get
        End Property

        ''' <summary>Optional description text (empty string when none).</summary>
        Public ReadOnly Property Description() As String
            Get
                Return If(_descriptor.Description, String.Empty)
            End Get
        End Property

        ''' <summary>Category label (empty string when none).</summary>
        Public ReadOnly Property Category() As String
            Get
                Return If(_descriptor.Category, String.Empty)
            End Get
        End Property

        ''' <summary>Sorting weight. Smaller values come first.</summary>
        Public ReadOnly Property Order() As Integer
            Get
                ' Looked up on every read. A property without the attribute gets Integer.MaxValue
                ' and sorts after every ordered property.
                Dim attr = _descriptor.Attributes.OfType(Of PropertyOrderAttribute)().FirstOrDefault()
                If Not attr Is Nothing Then
                    Return attr.Order
                End If
                Return Integer.MaxValue
            End Get
        End Property

        ''' <summary>True when the property should be displayed.</summary>
        Public ReadOnly Property IsBrowsable() As Boolean
            Get
                Return _descriptor.IsBrowsable
            End Get
        End Property

        ''' <summary>True when the property value cannot be edited.</summary>
        Public ReadOnly Property IsReadOnly() As Boolean
            Get
                Return _descriptor.IsReadOnly
            End Get
        End Property

        ''' <summary>
        ''' True when every <see cref="DependsOnAttribute"/> condition declared on the property
        ''' evaluates to true, i.e. the editor should be enabled. Re-evaluates whenever the
        ''' source object raises <c>PropertyChanged</c> for any referenced dependency property.
        ''' </summary>
        Public ReadOnly Property IsEnabled() As Boolean
            Get
                Return _isEnabled
            End Get
        End Property

        ''' <summary>
        ''' True when every <see cref="VisibleWhenAttribute"/> rule declared on the property
        ''' evaluates to true (or no rules are declared).
        ''' </summary>
        Public ReadOnly Property IsVisible() As Boolean
            Get
                Return _isVisible
            End Get
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>True when a <see cref="ItemsSourceAttribute"/> was declared.</summary>
        Public ReadOnly Property HasItemsSource() As Boolean
            Get
                ' Also True when the type came from a same-named foreign attribute, not only from
                ' ItemsSourceAttribute itself.
                Return Not _itemsSourceType Is Nothing
            End Get
        End Property

        ''' <summary>Lazily creates the declared items source and materialises the items.</summary>
        Public ReadOnly Property Items() As IReadOnlyList(Of ItemDescriptor)
            Get
                If _itemsSourceType Is Nothing Then
                    Return Nothing
                End If

                ' The result is cached even when it is an empty fallback, so a failed build is not
                ' retried until RefreshLocalization clears the cache.
                If _items Is Nothing Then
                    _items = BuildItems()
                End If

                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Instantiates the source type through its public parameterless constructor. It uses the
        ''' IItemsSource interface when the instance implements it and otherwise uses reflection.
        ''' Any exception from construction, GetValues or reflection yields an empty array instead
        ''' of propagating to the binding.
        ''' </summary>
        Private Function BuildItems() As IReadOnlyList(Of ItemDescriptor)
            Try
                Dim source As Object = Activator.CreateInstance(_itemsSourceType)
                If source Is Nothing Then
                    Return Array.Empty(Of ItemDescriptor)()
                End If
                ' Native items source.
                Dim native As IItemsSource = TryCast(source, IItemsSource)
                If Not native Is Nothing Then
                    Dim nativeItems As IEnumerable(Of ItemDescriptor) = native.GetValues()
                    If nativeItems Is Nothing Then
                        Return Array.Empty(Of ItemDescriptor)()
                    End If

                    ' Null entries from a native source are dropped, so templates never receive a
                    ' Nothing item.
                    Return nativeItems.Where(Function(d) Not d Is Nothing).ToList()
                End If

                Return ExtractForeignItems(source)
            Catch
                Return Array.Empty(Of ItemDescriptor)()
            End Try

        End Function

        ''' <summary>
        ''' Finds an attribute that is not the local ItemsSourceAttribute but whose simple type name
        ''' is exactly "ItemsSourceAttribute" (ordinal, case-sensitive). It reads its "Type"
        ''' property, or "ItemsSourceType" if "Type" does not exist. The first attribute yielding a
        ''' non-null Type wins.
        ''' </summary>
        Private Shared Function ResolveForeignItemsSourceType(ByVal descriptor As PropertyDescriptor) As Type
            For Each attr As Attribute In descriptor.Attributes
                If attr Is Nothing Then
                    Continue For
                End If

                Dim attributeType As Type = attr.GetType()
                If attributeType Is GetType(ItemsSourceAttribute) OrElse Not String.Equals(attributeType.Name, "ItemsSourceAttribute", StringComparison.Ordinal) Then
                    Continue For
                End If

                Dim candidate As Reflection.PropertyInfo = If(attributeType.GetProperty("Type"), attributeType.GetProperty("ItemsSourceType"))
                ' A property value that is not a Type becomes Nothing here, and the loop moves on
                ' to the next attribute.
                Dim resolved As Type = TryCast(candidate?.GetValue(attr, Nothing), Type)
                If Not resolved Is Nothing Then
                    Return resolved
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Uses duck typing: it calls a public parameterless GetValues by name and reads each
        ''' returned object's Value and DisplayName properties. A non-enumerable result gives an
        ''' empty list, and elements lacking either property are skipped.
        ''' </summary>
        Private Shared Function ExtractForeignItems(ByVal instance As Object) As IReadOnlyList(Of ItemDescriptor)
            Dim getValues As Reflection.MethodInfo = instance.GetType().GetMethod("GetValues", Type.EmptyTypes)
            If getValues Is Nothing Then
                Return Array.Empty(Of ItemDescriptor)()
            End If

            Dim rawItems As Object = getValues.Invoke(instance, Nothing)
            Dim result As New List(Of ItemDescriptor)()
            Dim enumerable As Collections.IEnumerable = TryCast(rawItems, Collections.IEnumerable)
            If enumerable Is Nothing Then Return result
            For Each rawItem As Object In enumerable
                If rawItem Is Nothing Then
                    Continue For
                End If

                Dim valueProperty As Reflection.PropertyInfo = rawItem.GetType().GetProperty("Value")
                Dim displayNameProperty As Reflection.PropertyInfo = rawItem.GetType().GetProperty("DisplayName")
                If valueProperty Is Nothing OrElse displayNameProperty Is Nothing Then
                    Continue For
                End If

                Dim itemValue As Object = valueProperty.GetValue(rawItem, Nothing)
                Dim itemDisplayName As String = TryCast(displayNameProperty.GetValue(rawItem, Nothing), String)
                ' A DisplayName that is null or not a string falls back to the value's text. For
                ' example, Value 5 with DisplayName Nothing becomes "5", and a null Value becomes
                ' an empty string.
                result.Add(New ItemDescriptor(itemValue, If(itemDisplayName, If(itemValue Is Nothing, String.Empty, itemValue.ToString()))))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Direct value access. The setter is a no-op for read-only properties.
        ''' </summary>
        Public Property Value() As Object
            Get
                Try
                    ' Exceptions thrown by the property getter are swallowed and surface as
                    ' Nothing, so a binding shows an empty value instead of failing.
                    Return _descriptor.GetValue(_instance)
                Catch
                    Return Nothing
                End Try
            End Get
            Set(ByVal value As Object)
                If _descriptor.IsReadOnly Then
                    Return
                End If

                ' Set before SetValue because the source may raise PropertyChanged synchronously
                ' from inside its own setter.
                _isWritingValue = True
                Try
                    ' ConvertValue failures, including an unparsable enum string, and exceptions
                    ' from the property setter all land in the empty Catch. The caller gets no
                    ' exception, and the setter raises no notification.
                    _descriptor.SetValue(_instance, ConvertValue(value, _descriptor.PropertyType))
                Catch
                Finally
                    ' Reset in Finally so that a failed write does not leave later source
                    ' notifications suppressed.
                    _isWritingValue = False
                End Try

            End Set
        End Property

        ''' <summary>Returns the first attribute of the given type, if any.</summary>
        Public Function GetAttribute(Of T As Attribute)() As T
            ' Queries the descriptor's attributes on each call; many of the getters below depend
            ' on this without caching.
            Return _descriptor.Attributes.OfType(Of T)().FirstOrDefault()
        End Function

        ''' <summary>Returns every attribute of the given type.</summary>
        Public Function GetAttributes(Of T As Attribute)() As IEnumerable(Of T)
            Return _descriptor.Attributes.OfType(Of T)()
        End Function

        Public ReadOnly Property HasSpinner() As Boolean
            Get
                ' Nullable numeric types count too, because IsNumericType unwraps Nullable.
                If Not IsNumericType(PropertyType) Then
                    Return False
                End If

                Dim attr As NumericIncrementAttribute = GetAttribute(Of NumericIncrementAttribute)()
                If attr Is Nothing Then
                    Return True
                End If
                ' An explicit increment of zero turns the spinner off; no attribute at all leaves
                ' it on.
                Return Not attr.Increment = 0
            End Get
        End Property

        Public ReadOnly Property NumericIncrement() As Double
            Get
                Dim attr As NumericIncrementAttribute = GetAttribute(Of NumericIncrementAttribute)()
                ' A zero increment is treated like a missing attribute. For example, a Decimal
                ' property without the attribute steps by 0.1, and an Int32 property steps by 1.0.
                If attr IsNot Nothing AndAlso attr.Increment <> 0 Then
                    Return attr.Increment
                End If
                Return If(IsIntegerType(PropertyType), 1.0, 0.1)
            End Get
        End Property

        Public ReadOnly Property NumericMinimum() As Double
            Get
                Dim attr As NumericRangeAttribute = GetAttribute(Of NumericRangeAttribute)()
                If attr Is Nothing Then
                    ' With no range attribute the bounds span the whole Double range, so the clamp
                    ' in StepValue has no effect.
                    Return Double.MinValue
                End If
                Return attr.Minimum
            End Get
        End Property

        Public ReadOnly Property NumericMaximum() As Double
            Get
                Dim attr As NumericRangeAttribute = GetAttribute(Of NumericRangeAttribute)()
                If attr Is Nothing Then
                    Return Double.MaxValue
                End If
                Return attr.Maximum
            End Get
        End Property

        Private _incrementCommand As PropertyEntryRelayCommand
        Private _decrementCommand As PropertyEntryRelayCommand

        Public ReadOnly Property IncrementCommand() As ICommand
            Get
                If _incrementCommand Is Nothing Then
                    ' Commands are created on first access. RecomputeIsEnabled raises
                    ' CanExecuteChanged only on commands that already exist, which is enough
                    ' because an uncreated command has no listeners.
                    _incrementCommand = New PropertyEntryRelayCommand(Sub(p) StepValue(1), Function(p) HasSpinner AndAlso IsEnabled AndAlso Not IsReadOnly)
                End If
                Return _incrementCommand
            End Get
        End Property

        Public ReadOnly Property DecrementCommand() As ICommand
            Get
                If _decrementCommand Is Nothing Then
                    _decrementCommand = New PropertyEntryRelayCommand(Sub(p) StepValue(-1), Function(p) HasSpinner AndAlso IsEnabled AndAlso Not IsReadOnly)
                End If
                Return _decrementCommand
            End Get
        End Property

        ''' <summary>
        ''' Reads the value as a Double, adds one signed increment, clamps it to the range, and
        ''' rounds to the increment's precision before writing it back through the Value setter.
        ''' </summary>
        Private Sub StepValue(ByVal direction As Integer)
            If Not HasSpinner OrElse IsReadOnly Then
                Return
            End If

            Dim current As Double = 0
            Try
                ' A string that cannot be parsed, or a type Convert cannot handle, throws here and
                ' the step then starts from 0.
                current = Convert.ToDouble(Value, CultureInfo.InvariantCulture)
            Catch
                current = 0
            End Try

            ' Math.Sign makes any positive direction step by exactly one increment and any
            ' negative direction step back by one.
            Dim delta As Double = NumericIncrement * Math.Sign(direction)
            Dim newValue As Double = current + delta
            ' For example, value 9.95 with increment 0.1 and maximum 10 gives 10.05, which is
            ' clamped to 10.
            newValue = Math.Min(Math.Max(newValue, NumericMinimum), NumericMaximum)

            ' Rounding to the increment's digits removes binary drift, for example 0.1 + 0.2 =
            ' 0.30000000000000004 becomes 0.3 with one digit. Math.Round only accepts 0 to 15
            ' digits, which is why the range is checked.
            Dim decimals As Integer = GetDecimalDigits(NumericIncrement)
            If decimals >= 0 AndAlso decimals <= 15 Then
                newValue = Math.Round(newValue, decimals, MidpointRounding.AwayFromZero)
            End If
            ' The setter converts the Double back to the property's type through ConvertValue, for
            ' example to Int32 for an integer property.
            Value = newValue
            ' Raised here because the setter's flag suppresses the source's own echo for this
            ' property.
            RaisePropertyChanged(NameOf(Value))

        End Sub

        ''' <summary>
        ''' Counts fractional digits of the round-trip ("R") text, adjusting for an exponent.
        ''' Example: 0.25 gives 2. "1.5E-05" gives 1 - (-5) = 6. "1.5E+20" gives 1 - 20, which is
        ''' clamped to 0. "1E-05" has no dot and gives 0 - (-5) = 5.
        ''' </summary>
        Private Shared Function GetDecimalDigits(ByVal value As Double) As Integer
            If Double.IsNaN(value) OrElse Double.IsInfinity(value) Then
                Return 0
            End If
            ' The "R" format gives the shortest round-trip text, and Abs removes the sign so it is
            ' not counted as a character.
            Dim text As String = Math.Abs(value).ToString("R", CultureInfo.InvariantCulture)
            Dim dotIndex As Integer = text.IndexOf("."c)
            Dim expIndex As Integer = text.IndexOfAny(New Char() {"e"c, "E"c})
            If dotIndex < 0 Then
                ' "100" and "1E-05" have no fractional digits before the exponent.
                dotIndex = If(expIndex < 0, text.Length, expIndex) - 1
            End If
            ' Counts the characters between the dot and the exponent or end of text. For "0.25",
            ' dotIndex is 1 and the length is 4, so 4 - 1 - 1 = 2. For "100", dotIndex becomes 2,
            ' giving 0.
            Dim digits As Integer = If(expIndex < 0, text.Length, expIndex) - dotIndex - 1
            If expIndex >= 0 Then
                Dim exponent As Integer = 0
                ' The Integer style accepts a leading sign, so "+20" and "-05" parse; if parsing
                ' fails, the exponent stays 0.
                Int32.TryParse(text.Substring(expIndex + 1), Globalization.NumberStyles.Integer, CultureInfo.InvariantCulture, exponent)
                digits -= exponent
            End If

            If digits < 0 Then
                digits = 0
            End If
            Return digits

        End Function

        Private Shared Function IsNumericType(ByVal t As Type) As Boolean
            If t Is Nothing Then
                Return False
            End If

            ' Unwrapping Nullable lets Integer? and Double? count as numeric.
            Dim underlying As Type = If(Nullable.GetUnderlyingType(t), t)
            Return IsIntegerType(underlying) OrElse underlying Is GetType(Single) OrElse underlying Is GetType(Double) OrElse underlying Is GetType(Decimal)

        End Function

        Private Shared Function IsIntegerType(ByVal t As Type) As Boolean
            If t Is Nothing Then
                Return False
            End If

            Dim underlying As Type = If(Nullable.GetUnderlyingType(t), t)
            Return underlying Is GetType(Byte) OrElse underlying Is GetType(SByte) OrElse underlying Is GetType(Int16) OrElse underlying Is GetType(UInt16) OrElse underlying Is GetType(Int32) OrElse underlying Is GetType(UInt32) OrElse underlying Is GetType(Int64) OrElse underlying Is GetType(UInt64)

        End Function

        Public ReadOnly Property MultilineMinLines() As Integer
            Get
                Dim attr As MultilineAttribute = GetAttribute(Of MultilineAttribute)()
                If attr IsNot Nothing Then
                    Return attr.MinLines
                End If
                ' A multiline property without the attribute gets 3 minimum and 8 maximum lines.
                Return 3
            End Get
        End Property

        Public ReadOnly Property MultilineMaxLines() As Integer
            Get
                Dim attr As MultilineAttribute = GetAttribute(Of MultilineAttribute)()
                If attr IsNot Nothing Then
                    Return attr.MaxLines
                End If
                Return 8
            End Get
        End Property

        Public ReadOnly Property HasDefaultValue() As Boolean
            Get
                ' Checks for the attribute's presence, so DefaultValue(Nothing) still counts as
                ' having a default, which resets to Nothing.
                Return Not (GetAttribute(Of DefaultValueAttribute)() Is Nothing)
            End Get
        End Property

        Public ReadOnly Property DefaultValue() As Object
            Get
                Dim attr As DefaultValueAttribute = GetAttribute(Of DefaultValueAttribute)()
                If attr IsNot Nothing Then
                    Return attr.Value
                End If
                Return Nothing
            End Get
        End Property

        Private _resetCommand As PropertyEntryRelayCommand

        Public ReadOnly Property ResetCommand() As ICommand
            Get
                If _resetCommand Is Nothing Then
                    ' Its CanExecute depends on IsEnabled, so RecomputeIsEnabled re-raises
                    ' CanExecuteChanged on it.
                    _resetCommand = New PropertyEntryRelayCommand(Sub(p) ResetToDefault(), Function(p) HasDefaultValue AndAlso IsEnabled AndAlso Not IsReadOnly)
                End If
                Return _resetCommand
            End Get
        End Property

        Private Sub ResetToDefault()
            If Not HasDefaultValue OrElse IsReadOnly Then
                Return
            End If

            ' Goes through the Value setter, so a Nothing default on a non-nullable value type is
            ' written as that type's default, for example 0 for Integer.
            Value = DefaultValue
            RaisePropertyChanged(NameOf(Value))

        End Sub

        ''' <summary>
        ''' A null or empty property name follows the PropertyChanged convention for "everything
        ''' changed", so it re-raises Value and re-evaluates every rule.
        ''' </summary>
        Private Sub OnSourcePropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

            If e Is Nothing Then
                Return
            End If

            If String.IsNullOrEmpty(e.PropertyName) OrElse String.Equals(e.PropertyName, PropertyName, StringComparison.Ordinal) Then
                ' Skipped while this entry is writing, because the write path raises Value itself
                ' once the write finishes.
                If Not _isWritingValue Then
                    RaisePropertyChanged(NameOf(Value))
                End If
            End If

            ' Re-evaluates only when a dependency names the changed property, so unrelated changes
            ' on the source cost nothing.
            If _dependencies.Count > 0 AndAlso (String.IsNullOrEmpty(e.PropertyName) OrElse _dependencies.Any(Function(d) String.Equals(d.PropertyName, e.PropertyName, StringComparison.Ordinal))) Then
                RecomputeIsEnabled()
            End If

            If _visibilityRules.Count > 0 AndAlso (String.IsNullOrEmpty(e.PropertyName) OrElse _visibilityRules.Any(Function(rule) String.Equals(rule.PropertyName, e.PropertyName, StringComparison.Ordinal))) Then
                RecomputeIsVisible()
            End If

        End Sub

        ''' <summary>
        ''' Enabled only when every dependency holds. Change events fire only when the result flips,
        ''' and the commands are refreshed because their CanExecute includes IsEnabled.
        ''' </summary>
        Private Sub RecomputeIsEnabled()
            Dim newValue As Boolean = True
            If _dependencies.Count > 0 Then
                newValue = _dependencies.All(Function(d) EvaluateDependency(d))
            End If
            If newValue <> _isEnabled Then
                _isEnabled = newValue
                RaisePropertyChanged(NameOf(IsEnabled))
                _incrementCommand?.RaiseCanExecuteChanged()
                _decrementCommand?.RaiseCanExecuteChanged()
                _resetCommand?.RaiseCanExecuteChanged()
            End If

        End Sub

        Private Function EvaluateDependency(ByVal d As DependsOnAttribute) As Boolean
            ' The dependency is looked up by name on each evaluation. A name that does not exist
            ' on the instance counts as satisfied, so a misspelled dependency leaves the editor
            ' enabled.
            Dim dependency As PropertyDescriptor = TypeDescriptor.GetProperties(_instance)(d.PropertyName)
            If dependency Is Nothing Then
                Return True
            End If

            Dim depValue As Object = Nothing
            Try
                depValue = dependency.GetValue(_instance)
            Catch
                ' A throwing getter is also treated as satisfied, not as a disabling condition.
                Return True
            End Try

            Dim truthy As Boolean = IsTruthy(depValue)
            ' For example, a dependency value of 0 gives truthy False; with InvertCondition the
            ' result becomes True, so the editor is enabled.
            Return If(d.InvertCondition, Not truthy, truthy)

        End Function

        ''' <summary>
        ''' Visible only when every rule holds. The commands are not refreshed here because their
        ''' CanExecute does not read IsVisible.
        ''' </summary>
        Private Sub RecomputeIsVisible()
            Dim newValue As Boolean = True
            If _visibilityRules.Count > 0 Then
                newValue = _visibilityRules.All(Function(r) EvaluateVisibility(r))
            End If
            If newValue <> _isVisible Then
                _isVisible = newValue
                RaisePropertyChanged(NameOf(IsVisible))
                RaiseEvent IsVisibleChanged(Me, EventArgs.Empty)
            End If

        End Sub

        Private Function EvaluateVisibility(ByVal rule As VisibleWhenAttribute) As Boolean
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(_instance)(rule.PropertyName)
            If prop Is Nothing Then
                Return True
            End If

            Dim depValue As Object = Nothing
            Try
                depValue = prop.GetValue(_instance)
            Catch
                Return True
            End Try

            Select Case rule.Match
                Case VisibleWhenMatch.Equal
                    ' Object.Equals compares boxed values, so the types must match as well: a
                    ' boxed Integer 1 does not equal a boxed Long 1.
                    Return Object.Equals(depValue, rule.ExpectedValue)
                Case VisibleWhenMatch.NotEqual
                    Return Not Object.Equals(depValue, rule.ExpectedValue)
                Case VisibleWhenMatch.Truthy
                    Return IsTruthy(depValue)
            End Select
            ' A Match value not handled above leaves the property visible.
            Return True

        End Function

        ''' <summary>
        ''' Nothing is False, a Boolean is itself, and a string is True when it is non-empty, so "0"
        ''' and "False" are True. Other values are True when they convert to a non-zero Double, and
        ''' values Convert cannot handle count as True.
        ''' </summary>
        Private Shared Function IsTruthy(ByVal value As Object) As Boolean
            If value Is Nothing Then
                Return False
            End If

            If TypeOf value Is Boolean Then
                Return CBool(value)
            End If

            If TypeOf value Is String Then
                Return Not String.IsNullOrEmpty(CStr(value))
            End If

            Try
                Dim d As Double = Convert.ToDouble(value, CultureInfo.InvariantCulture)
                Return Not (d = 0)
            Catch
                Return True
            End Try

        End Function

        ''' <summary>
        ''' Tries, in order: null handling, values already of the target type, case-insensitive enum
        ''' parsing from strings, then Convert.ChangeType. If ChangeType fails, the original value
        ''' is returned unchanged for SetValue to accept or reject.
        ''' </summary>
        Private Shared Function ConvertValue(ByVal value As Object, ByVal targetType As Type) As Object
            If targetType Is Nothing Then
                Return value
            End If
            If value Is Nothing Then
                ' Allow null only for nullable / reference types.
                If targetType.IsValueType AndAlso Nullable.GetUnderlyingType(targetType) Is Nothing Then
                    ' A Nothing value for a non-nullable value type becomes that type's default
                    ' instance.
                    Return Activator.CreateInstance(targetType)
                End If
                Return Nothing
            End If

            Dim underlying As Type = If(Nullable.GetUnderlyingType(targetType), targetType)
            ' Checks against the unwrapped type, so a boxed Integer passes straight through for an
            ' Integer? property.
            If underlying.IsInstanceOfType(value) Then
                Return value
            End If

            If underlying.IsEnum AndAlso TypeOf value Is String Then
                Return [Enum].Parse(underlying, CStr(value), True)
            End If

            Try
                ' Uses the current culture, unlike the invariant culture used in StepValue, so
                ' text such as "1,5" parses as 1.5 where the comma is the decimal separator.
                Return Convert.ChangeType(value, underlying, CultureInfo.CurrentCulture)
            Catch
                Return value
            End Try

        End Function

        Private Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' Called when culture changes: drops the cached items and raises PropertyChanged so that
        ''' displayed names/descriptions/categories re-resolve.
        ''' </summary>
        Public Sub RefreshLocalization()
            ' Clearing the cache makes the next Items read rebuild the list, so item display names
            ' can change too.
            _items = Nothing
            RaisePropertyChanged(NameOf(DisplayName))
            RaisePropertyChanged(NameOf(Description))
            RaisePropertyChanged(NameOf(Category))
            ' Items is only announced when an items source exists; otherwise its getter would
            ' still return Nothing.
            If Not _itemsSourceType Is Nothing Then
                RaisePropertyChanged(NameOf(Items))
            End If

        End Sub

        ''' <summary>Detaches from the source object's change notifications.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' A repeated Dispose call is a no-op. The entry still answers reads afterwards but no
            ' longer tracks source changes, so Value, IsEnabled and IsVisible stop updating.
            If _disposed Then
                Return
            End If
            _disposed = True
            If Not _sourceNotify Is Nothing Then
                RemoveHandler _sourceNotify.PropertyChanged, AddressOf OnSourcePropertyChanged
            End If
        End Sub

    End Class
End Namespace
