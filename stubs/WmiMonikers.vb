' Stands in for the part of Visual Basic's GetObject that binds a WMI moniker: that needs COM,
' which Mono lacks. A "winmgmts:" path whose class is StdRegProv binds the StdRegProv stand-in
' beside this file; any other path goes on to Microsoft.VisualBasic's own GetObject.
Module WmiMonikers

    Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) _
            AndAlso PathName.EndsWith(":StdRegProv", StringComparison.OrdinalIgnoreCase) Then
            Return New StdRegProv
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module
