Imports System.Globalization

Public Module XMLfunctions

    ''' <summary>
    ''' Parse the passed value and set it into the object property or field.
    ''' The value is parsed and converted based on the datatype of the object property or field.
    ''' </summary>
    ''' <param name="aObject">Object with property</param>
    ''' <param name="aFieldName">Name of the property or member variable to set</param>
    ''' <param name="aValue">value to be set</param>
    ''' <returns>false if the field name does not exist or any parse fails</returns>
    Public Function SetSomething(ByRef aObject As Object, aFieldName As String, aValue As Object) As Boolean

        ' A Nothing aObject throws here, before the Try, so the caller gets the exception instead
        ' of False.
        Dim lType As System.Type = aObject.GetType
        Dim lStatus As Boolean = True

        Try

            'Lets first see if its a field and if it is then lets get going
            Dim lProperty As System.Reflection.PropertyInfo = lType.GetProperty(aFieldName)

            If Not lProperty Is Nothing Then

                ' Nullable members report TypeCode.Object and fall to Case Else, so they are never
                ' set.
                Select Case Type.GetTypeCode(lProperty.PropertyType)
                    ' Boolean.Parse accepts only "True" or "False", in any case, so "1" or "0"
                    ' fails and returns False.
                    Case TypeCode.Boolean : lProperty.SetValue(aObject, Boolean.Parse(aValue), Nothing)
                    ' Invariant culture keeps '.' as the decimal separator whatever the user's
                    ' locale is.
                    Case TypeCode.Byte : lProperty.SetValue(aObject, Byte.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    ' Only the first character of the value is kept.
                    Case TypeCode.Char : lProperty.SetValue(aObject, CChar(aValue), Nothing)
                    ' A value ending in "Z" is turned into local time here, and timeZ turns it
                    ' back into the same instant.
                    Case TypeCode.DateTime : lProperty.SetValue(aObject, DateTime.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.Decimal : lProperty.SetValue(aObject, Decimal.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.Double : lProperty.SetValue(aObject, [Double].Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.Int16 : lProperty.SetValue(aObject, Int16.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.Int32 : lProperty.SetValue(aObject, [Int32].Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.Int64 : lProperty.SetValue(aObject, Int64.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.SByte : lProperty.SetValue(aObject, SByte.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.Single : lProperty.SetValue(aObject, Single.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.String : lProperty.SetValue(aObject, CStr(aValue), Nothing)
                    Case TypeCode.UInt16 : lProperty.SetValue(aObject, UInt16.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.UInt32 : lProperty.SetValue(aObject, UInt32.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case TypeCode.UInt64 : lProperty.SetValue(aObject, UInt64.Parse(aValue, CultureInfo.InvariantCulture), Nothing)
                    Case Else : lStatus = False
                End Select
            Else
                Dim lfield As System.Reflection.FieldInfo = lType.GetField(aFieldName)
                If Not lfield Is Nothing Then
                    Select Case Type.GetTypeCode(lfield.FieldType)
                        Case TypeCode.Boolean : lfield.SetValue(aObject, Boolean.Parse(aValue))
                        Case TypeCode.Byte : lfield.SetValue(aObject, Byte.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Char : lfield.SetValue(aObject, CChar(aValue))
                        Case TypeCode.DateTime : lfield.SetValue(aObject, DateTime.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Decimal : lfield.SetValue(aObject, Decimal.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Double : lfield.SetValue(aObject, [Double].Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Int16 : lfield.SetValue(aObject, Int16.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Int32 : lfield.SetValue(aObject, [Int32].Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Int64 : lfield.SetValue(aObject, Int64.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.SByte : lfield.SetValue(aObject, SByte.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.Single : lfield.SetValue(aObject, Single.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.String : lfield.SetValue(aObject, CStr(aValue))
                        Case TypeCode.UInt16 : lfield.SetValue(aObject, UInt16.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.UInt32 : lfield.SetValue(aObject, UInt32.Parse(aValue, CultureInfo.InvariantCulture))
                        Case TypeCode.UInt64 : lfield.SetValue(aObject, UInt64.Parse(aValue, CultureInfo.InvariantCulture))
                        Case Else : lStatus = False
                    End Select
                Else
                    lStatus = False
                End If
            End If

        Catch ex As Exception
            ' Parse errors, overflow and read-only members all end up here. SetValue is the last
            ' step in each case, so a failure leaves the member unchanged.
            lStatus = False
        End Try

        Return (lStatus)

    End Function

    ''' <summary>
    ''' Form a GPX-type time string from the given .NET date/time.
    ''' </summary>
    ''' <param name="aTime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function timeZ(aTime As DateTime) As String
        ' A DateTime whose Kind is Unspecified is treated as local time before the conversion.
        timeZ = aTime.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture) 'sec is 2-digit with leading 0
        'remove milliseconds if zero
        If timeZ.EndsWith(".000") Then
            ' The text before ".fff" is 19 characters long, so "...T08:05:03.000" becomes
            ' "...T08:05:03", while ".250" is kept.
            timeZ = timeZ.Substring(0, 19)
        End If
        timeZ &= "Z"
    End Function

    ''' <summary>
    ''' Form simple XML fragment from given parts.
    ''' </summary>
    ''' <param name="aTag">Tag without < or ></param>
    ''' <param name="aValue">Value of element, null if none</param>
    ''' <returns>XML fragment ending in newline, zero-length string if nothing was specified in value</returns>
    ''' <remarks></remarks>
    Public Function XMLfragment(aTag As String, aValue As Object) As String
        If aValue IsNot Nothing Then
            Dim lStr As String = aValue.ToString
            If lStr IsNot Nothing Then
                ' Trimming only decides whether the value is empty. The untrimmed value is what
                ' gets written, and a value of only spaces gives an empty string.
                lStr = lStr.Trim
                If lStr.Length > 0 Then
                    'allow element values anything: < > & and quotes are written as entities
                    Return "<" & aTag & ">" & Security.SecurityElement.Escape(CStr(aValue)) & "</" & aTag & ">" & vbLf
                End If
            End If
        End If
        Return String.Empty
    End Function

End Module
