namespace AlmeDex.OBVARIX.DashBoard.Common
{
    /// <summary>Result of DBConnection.GetDataFromQuery and DBTableObj.ExecuteQuery: 0 when the query ran.</summary>
    public static class DB_ERROR_CODE
    {
        public const int NO_ERRORS = 0;
    }

    /// <summary>How DBConnection.DoUpdateRel writes the release value: type 0 writes it as a number.</summary>
    public static class UpdtReleaseDB
    {
        public static class DbRelValType
        {
            public const int TBL_TYPE_INT = 0;
        }
    }
}
