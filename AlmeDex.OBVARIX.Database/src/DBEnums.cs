namespace AlmeDex.OBVARIX.Database
{
    /// <summary>
    /// Engine behind a DBConnection. The callers spell the same engine in two ways (Odbc/ODBC,
    /// SQLite/SQLITE): each pair is one value. SQLSERVERUSR has no case in Connect.
    /// </summary>
    public enum DBConnType
    {
        Odbc = 0, ODBC = Odbc,
        SQLite = 1, SQLITE = SQLite,
        SQLSERVERUSR = 2
    }

    /// <summary>
    /// ODBC SQLGetInfo items read by GetInfoStringUnhandled; the names are matched by name against
    /// the ODBC provider's own SQL_INFO enum, so they must keep its spelling.
    /// </summary>
    public enum SQL_INFO
    {
        DRIVER_NAME = 6,
        DRIVER_VER = 7,
        ODBC_VER = 10,
        DBMS_NAME = 17,
        DBMS_VER = 18
    }

    /// <summary>ODBC SQL data type codes: the key of DBConnection.SQLFieldType.</summary>
    public enum SqlDataTypes
    {
        SQL_CHAR = 1,
        SQL_INTEGER = 4,
        SQL_FLOAT = 6,
        SQL_VARCHAR = 12,
        SQL_TYPE_TIMESTAMP = 93,
        SQL_LONGVARCHAR = -1,
        SQL_LONGVARBINARY = -4,
        SQL_DB2_BLOB = -98
    }

    /// <summary>
    /// Field types. 006 matches them by their lower-case names (string, text, blob, integer, float,
    /// double, datetime), so no two members share a value.
    /// </summary>
    public enum FieldTypeEnum
    {
        String, Text, Blob, Integer, Float, Double, DateTime, FieldTypeVoid
    }

    /// <summary>Order of an index column, written into CREATE INDEX.</summary>
    public enum OrderType
    {
        Asc, Desc
    }
}
