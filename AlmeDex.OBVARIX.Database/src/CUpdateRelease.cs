using System.Collections.Generic;

namespace AlmeDex.OBVARIX.Database
{
    /// <summary>
    /// данные об обновлениях БД и путь к лог файлу
    /// </summary>
    public class CUpdateRelease
    {
        //----- Набор запросов для обновлений `ключ:номер_сборки, значение:sql_запрос для выполнения`
        public SortedDictionary<int, string> UpdRelSql; // сортированный набор запросов для обновлений БД, ключ из настроек

        //----- данные из таблицы конфигураций, для обновления версий БД
        public string ConfigTableName; // имя таблицы конфигураций
        public string CfgTlbKeyFieldName; // имя поля - имя записи!
        public string CfgTlbValueFieldName;// - в таблице конфигураций!
        public object CfgTlbStepFieldKeyValue; // значение поля - имя записи с этапом
        public object CfgTlbReleaseFieldKeyValue; // значение поля - имя записи с версией
        public int CfgTlbRelValType; // способ которым читать версию
        //----- путь для создания лога
        public string PathToLog; // путь к файлу логгера

        public CUpdateRelease()
        {
            UpdRelSql = new SortedDictionary<int, string>();
        }

        //--- очистка данных
        public void ClearAll()
        {
            UpdRelSql.Clear();
            ConfigTableName = "";
            CfgTlbKeyFieldName = "";
            CfgTlbStepFieldKeyValue = "";
            CfgTlbReleaseFieldKeyValue = "";
            CfgTlbValueFieldName = "";
            CfgTlbRelValType = 0;
            PathToLog = "";
        }
    }
}
