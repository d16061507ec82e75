' Stand-in for the engineering-data server: the options of queries and relationship expansion.
Namespace SPF.Server.DataAccess

    ''' <summary>Which way a relationship is followed (the project spells the same directions several ways).</summary>
    Public Enum ExpandRelationDirection
        None
        Start1End2
        Start2End1
        End1
        End2
        Both
        Forward
        Inverse
        End1ToEnd2
        End2ToEnd1
        Relation1To2
        DirectionRelation2to1
        DBToSession
        Side1
    End Enum

    ''' <summary>How a criterion joins the others of the same property.</summary>
    Public Enum CriteriaJoinType
        AND_
        OR_
    End Enum

    Public Enum QueryType
        AllProperties
        QueryRelForDuplicate
    End Enum

    ''' <summary>How GetObject finds its object.</summary>
    Public Enum GetObjType
        UID
        ByUID
        Instance
        Rev
        SPFConfiguration
        ConfigurationTop
        ClassDef
    End Enum

End Namespace
