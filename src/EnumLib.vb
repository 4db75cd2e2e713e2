Option Explicit On

Module EnumLib

    ''' <summary>Defines a width for this enumeration. Use on the 0th member of a width-specifying enum.</summary>
    <AttributeUsage(System.AttributeTargets.Field)> _
    Public Class WidthAttribute
        Inherits Attribute
        Private m_iWidth As Integer
        Public Sub New(ByVal width As Integer)
            m_iWidth = width
        End Sub
        Public ReadOnly Property Width() As Integer
            Get
                Return m_iWidth
            End Get
        End Property
    End Class
    
    Public Function CEnum(Of T)(ByVal stringValue As String) As T
        Dim Value As T
        ' first try the default parse, which is pretty strict
        If CEnum(Of T)(Value, stringValue) Then
            Return Value
        Else
            ' Empty text also ends up here.
            Throw New Exception(stringValue & " is not a member of " & GetType(T).Name & ".")
        End If
    End Function

    Public Function CEnum(Of T)(ByVal stringValue As String, ByVal [Default] As T) As T
        Dim Value As T
        ' first try the default parse, which is pretty strict
        If CEnum(Of T)(Value, stringValue) Then
            Return Value
        Else
            ' Any failed match, including empty text, yields the default instead of throwing.
            Return [Default]
        End If
    End Function

    Public Function CEnum(Of T)(ByRef enumValue As T, ByVal stringValue As String, ByVal [Default] As T) As Boolean

        If CEnum(Of T)(enumValue, stringValue) Then
            Return True
        Else
            ' The default is written back, but False still tells the caller that no match was
            ' found.
            enumValue = [Default]
            Return False
        End If

    End Function

    Public Function CEnum(Of T)(ByRef enumValue As T, ByVal stringValue As String, Optional ByVal exactMatch As Boolean = False) As Boolean
        Dim enumType As Type = GetType(T)
        ' special case for empty string
        If stringValue Is Nothing OrElse stringValue.Length = 0 Then
            Return False
        End If
        ' first try the default parse, which is pretty strict
        Try
            ' Enum.Parse with ignoreCase also accepts comma-separated names and numeric text, and
            ' throws on anything else. The exception is swallowed so the looser matches below
            ' still get a try.
            enumValue = DirectCast([Enum].Parse(enumType, stringValue, True), T)
            Return True
        Catch
        End Try

        ' if exact match was required and it wasn't found, then bail...it isn't parsable
        If exactMatch Then Return False

        ' grab names and values
        Dim MyEnumNames() As String = [Enum].GetNames(enumType)
        ' GetNames and GetValues both return members in the same order, so index i pairs each name
        ' with its value.
        Dim MyEnumValues() As T = CType([Enum].GetValues(enumType), T())

        ' now loop through names and compare
        For i As Integer = 0 To MyEnumNames.Count - 1

            ' if the value parameter matches the name of this index, then get the value and return
            ' note that the Invariant compare should work fine for this since normal parse would have succeeded
            ' if there was case-sensitivity difference
            If String.Compare(stringValue, MyEnumNames(i), True) = 0 OrElse String.Compare(stringValue.Replace(" "c, "_"c), MyEnumNames(i), True) = 0 Then
                ' This runs when the text matches the name ignoring case, or matches with spaces
                ' read as underscores. For example, "Fast Mode" finds Fast_Mode.
                enumValue = MyEnumValues(i)
                Return True
            End If

            ' next check description attribute
            Dim descriptionAttributes() As Object = enumType.GetField(MyEnumNames(i)).GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
            ' Only the first DescriptionAttribute is checked, and it is compared ignoring case.
            If descriptionAttributes.Count > 0 Then
                Dim attrib As System.ComponentModel.DescriptionAttribute = DirectCast(descriptionAttributes(0), System.ComponentModel.DescriptionAttribute)
                If Not attrib Is Nothing Then
                    ' if we have a description attribute here and there's a match
                    If String.Compare(stringValue, attrib.Description, True) = 0 Then
                        enumValue = MyEnumValues(i)
                        Return True
                    End If
                End If
            End If
        Next

        ' finally check for an integer value that can be cast directly to the enumeration without
        ' being specified as an actual value for specific enumeration values
        If IsNumeric(stringValue) AndAlso Math.Abs(CDbl(stringValue)) <= Integer.MaxValue Then
            ' Fractional text is rounded, so "2.5" becomes 2. Text too large for Integer matches
            ' no member.
            Dim iEnumValue As Integer = CType(stringValue, Integer)
            If [Enum].IsDefined(enumType, iEnumValue) Then
                enumValue = DirectCast([Enum].ToObject(enumType, iEnumValue), T)
                Return True
            End If
        End If

        ' if we fell to here, nothing worked
        Return False

    End Function

    Public Function EnumToString(Of T)(ByVal Value As Integer) As String
        Dim enumType As Type = GetType(T)
        ' Values are compared as Integer, so T should be an Integer-based enumeration.
        Dim MyEnumValues() As Integer = CType([Enum].GetValues(enumType), Integer())
        For i As Integer = 0 To MyEnumValues.Length - 1
            If MyEnumValues(i) = Value Then
                Dim sValue As String = [Enum].GetNames(enumType)(i)
                ' here check desc attributes
                Dim descriptionAttributes() As Object = enumType.GetField(sValue).GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
                If descriptionAttributes.Count > 0 Then
                    Dim attrib As System.ComponentModel.DescriptionAttribute = DirectCast(descriptionAttributes(0), System.ComponentModel.DescriptionAttribute)
                    ' if we have a desc attribute here then return its value
                    If Not attrib Is Nothing Then sValue = attrib.Description
                End If
                ' Gives the description when one exists, otherwise the member name.
                Return sValue
            End If
        Next
        ' nothing found, return nothing
        Return Nothing
    End Function

    Public Function EnumToStringArray(Of T)() As String()
        Dim enumType As Type = GetType(T)
        Dim sEnumStringVals() As String = [Enum].GetNames(enumType)
        For i As Integer = 0 To sEnumStringVals.Count - 1

            Dim descriptionAttributes() As Object = enumType.GetField(sEnumStringVals(i)).GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
            If descriptionAttributes.Count > 0 Then
                Dim attrib As System.ComponentModel.DescriptionAttribute = DirectCast(descriptionAttributes(0), System.ComponentModel.DescriptionAttribute)
                ' Members without a description keep their plain name, so the array stays the same
                ' length and order as GetNames.
                If Not attrib Is Nothing Then sEnumStringVals(i) = attrib.Description
            End If
        Next
        Return sEnumStringVals
    End Function

    Public Function EnumToStringDictionary(Of T)() As Dictionary(Of T, String)
        Dim enumType As Type = GetType(T)
        Dim eValues() As T = CType([Enum].GetValues(enumType), T())
        Dim enumDict As New Dictionary(Of T, String)
        For i As Integer = 0 To eValues.Count - 1
            Dim sDesc As String = [Enum].GetNames(enumType)(i)
            ' here check desc attributes
            Dim descriptionAttributes() As Object = enumType.GetField(sDesc).GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
            If descriptionAttributes.Count > 0 Then
                Dim attrib As System.ComponentModel.DescriptionAttribute = DirectCast(descriptionAttributes(0), System.ComponentModel.DescriptionAttribute)
                ' if we have a desc attribute here then return its value
                If Not attrib Is Nothing Then enumDict.Item(eValues(i)) = attrib.Description
            Else
                ' Members sharing one value write to the same key, so the last name or description
                ' wins instead of throwing.
                enumDict.Item(eValues(i)) = sDesc
            End If
        Next

        Return enumDict
    End Function

    ''' <summary>
    ''' Per the attribute's note, the width is read from the member holding this value, usually the
    ''' 0th one.
    ''' </summary>
    Public Function EnumToWidth(Of T)(ByVal Value As Integer) As Integer
        Dim enumType As Type = GetType(T)
        Dim MyEnumValues() As Integer = CType([Enum].GetValues(enumType), Integer())
        For i As Integer = 0 To MyEnumValues.Length - 1
            If MyEnumValues(i) = Value Then
                Dim sValue As String = [Enum].GetNames(enumType)(i)
                ' here check width attributes
                Dim wAttributes() As Object = enumType.GetField(sValue).GetCustomAttributes(GetType(WidthAttribute), False)
                If wAttributes.Count > 0 Then
                    Dim attrib As WidthAttribute = DirectCast(wAttributes(0), WidthAttribute)
                    ' if we have a width attribute here then return its value
                    If Not attrib Is Nothing Then Return attrib.Width
                End If
                ' A matching member without a WidthAttribute returns 0, the same as when no member
                ' matches.
                Return Nothing
            End If
        Next
        ' nothing found, return 0 so that we know we're dealing with a default width enum
        Return 0
    End Function

End Module
