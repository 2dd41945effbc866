' Stand-in for the host's data server: the data source codes the converters write.
Namespace ATVInterfacesVB
    Public Enum ATVDataSource
        ATVUserInput = 1
    End Enum
End Namespace
