using System.ComponentModel;
using System.Data.Common;

namespace AlmeDex.OBVARIX.Database
{
    //------------------------------- CDBInfo ------------------------------------
    public class CDBInfo
    {
        [ReadOnly(true)] // только для чтения, для toolGrid
        public string DbmsName; // Имя СУБД
        public string DbmsVer; // Версия СУБД
        public string DriverName; // Имя ODBC драйвера
        public string DriverVer; // Версия ODBC драйвера
        public string OdbcVer; // Версия ODBC
        public string PhysicalDatabase;// путь и имя файла БД
        public string CollateSeq;// последовательность сортировки и сравнения UTF8
        public string User; // пользователь БД

        public void Clear()
        {
            DbmsName = "";
            DbmsVer = "";
            DriverName = "";
            DriverVer = "";
            OdbcVer = "";
            PhysicalDatabase = "";
            CollateSeq = "";
            User = "";
        }

        public CDBInfo() { }
    }
}
