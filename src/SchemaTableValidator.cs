/*
 * Checks that a DataTable has a column for each configured name, logging an error for every
 * missing one and returning false if any is absent.
 */
using System;
using System.Data;
using System.Linq;
using Logging;

namespace Validate
{
    public class SchemaTableValidator : TableValidator
    {
        private string[] _columns;
        private readonly Log _log;

        public SchemaTableValidator(string[] columns, Log log)
        {
            _columns = columns;
            _log = log;
        }

        public override bool Validate(DataTable dataTable)
        {
            var retVal = true;

            foreach (var column in _columns)
            {
                // Brackets are stripped first, so "[Name]" matches a column named Name; the ==
                // comparison is exact and case-sensitive.
                var fieldName = column.Replace("[","").Replace("]","");
                var dataColumn = dataTable.Columns.Cast<DataColumn>().FirstOrDefault(el => fieldName == el.ColumnName);

                if (dataColumn == null)
                {
                    var msg = String.Format("В загружаемом файле не найдено поле {0}. Импорт будет остановлен", column);
                    _log.AddError(msg);
                    // Keeps looping instead of returning early, so every missing column is logged.
                    retVal = false;
                }
            }

            return retVal;
        }
    }
}
