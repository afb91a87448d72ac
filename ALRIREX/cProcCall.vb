''' <summary>
''' Calls a stored procedure on an open connection of a data manager: the properties of the
''' parameter objects become its @parameters, the columns of its rows fill the properties of that name.
''' </summary>
Public Module cProcCall

    Private Function Command(ByVal oConn As DbConnection, ByVal sProc As String, ByVal aParams() As Object) As DbCommand
        Dim oCmd As DbCommand = oConn.CreateCommand()
        oCmd.CommandType = CommandType.StoredProcedure
        oCmd.CommandText = sProc
        For Each oParams As Object In aParams
            For Each oProp As PropertyInfo In oParams.GetType().GetProperties()
                Dim oParam As DbParameter = oCmd.CreateParameter()
                Dim oValue As Object = oProp.GetValue(oParams, Nothing)
                oParam.ParameterName = "@" & oProp.Name
                oParam.Value = If(oValue Is Nothing, DBNull.Value, If(TypeOf oValue Is [Enum], CObj(Convert.ToInt32(oValue)), oValue))
                oCmd.Parameters.Add(oParam)
            Next
        Next
        Return oCmd
    End Function

    Public Function Rows(Of T As New)(ByVal oConn As DbConnection, ByVal sProc As String, ByVal ParamArray aParams() As Object) As List(Of T)
        Dim oRows As New List(Of T)
        Using oConn
            Using oCmd As DbCommand = Command(oConn, sProc, aParams)
                Using oReader As DbDataReader = oCmd.ExecuteReader()
                    While oReader.Read()
                        Dim oRow As New T()
                        For i As Integer = 0 To oReader.FieldCount - 1
                            Dim oProp As PropertyInfo = GetType(T).GetProperty(oReader.GetName(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                            If oProp Is Nothing OrElse Not oProp.CanWrite OrElse oReader.IsDBNull(i) Then Continue For
                            Dim tProp As Type = If(Nullable.GetUnderlyingType(oProp.PropertyType), oProp.PropertyType)
                            Dim oValue As Object = oReader.GetValue(i)
                            oProp.SetValue(oRow, If(tProp.IsEnum, [Enum].ToObject(tProp, oValue), If(tProp Is GetType(Object), oValue, Convert.ChangeType(oValue, tProp))), Nothing)
                        Next
                        oRows.Add(oRow)
                    End While
                End Using
            End Using
        End Using
        Return oRows
    End Function

    ''' <summary>Runs the procedure; the first column of its first row (e.g. a new ID or a count), or Nothing.</summary>
    Public Function Execute(ByVal oConn As DbConnection, ByVal sProc As String, ByVal ParamArray aParams() As Object) As Object
        Using oConn
            Using oCmd As DbCommand = Command(oConn, sProc, aParams)
                Return oCmd.ExecuteScalar()
            End Using
        End Using
    End Function

End Module
