' Declares the enumerations the inspector uses for database providers and column types.
' ODBCColumnTypes and MSAccessColumnTypes reuse numbers that also appear in ColumnTypes, so
' converting one of their members through its integer value gives a ColumnTypes member; for
' example, DBTYPE_WVARCHAR and C are both 4, the value of nvarchar.
Option Explicit On 
Option Strict On

Namespace DBInspector.DBEntities
    Public Enum DBProviders
        MSAccess
        MSSQLServer
        MySql
        none
    End Enum

    Public Enum ODBCColumnTypes
        none = 0

        C = 4
        N = 5
        D = 6
        M = 2
        L = 12
    End Enum

    Public Enum MSAccessColumnTypes
        none = 0

        DBTYPE_I4 = 11

        DBTYPE_WVARCHAR = 4
        DBTYPE_CY = 9
        DBTYPE_WLONGVARCHAR = 7
        DBTYPE_DATE = 6
        DBTYPE_BOOL = 12
        DBTYPE_LONGVARBINARY = 22
        DBTYPE_I2 = 13
        DBTYPE_UI1 = 23
        DBTYPE_R4 = 17
        DBTYPE_R8 = 5
        DBTYPE_NUMERIC = 8

    End Enum

    Public Enum ColumnTypes
        bigint = 11
        binary = 23
        bit = 12
        [char] = 16
        datetime = 6
        [decimal] = 8
        [float] = 17
        image = 10
        int = 13
        money = 9
        nchar = 24
        ntext = 2
        numeric = 25
        nvarchar = 4
        real = 5
        smalldatetime = 3
        smallint = 14
        smallmoney = 18
        sql_variant = 19
        [text] = 7
        timestamp = 15
        tinyint = 20
        uniqueidentifier = 21
        varbinary = 22
        varchar = 1
        ''' <summary>
        ''' Zero is the default value of an unset ColumnTypes variable, so such a variable reads as
        ''' none.
        ''' </summary>
        none = 0 'unknown type
    End Enum


End Namespace
