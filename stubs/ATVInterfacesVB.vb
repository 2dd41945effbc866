' Stand-in for the host's data server: the data source codes the converters write.
Namespace ATVInterfacesVB
    Public Enum ATVDataSource
        ATVUserInput = 1
        rwATVUserInput = 1
        DS_UserInput = 1
        atvDataSourceInput = 1
        atvDataSourceUser = 1
        eSS = 1
    End Enum
End Namespace
