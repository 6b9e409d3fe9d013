/*
 * Base contract for checks run against a whole DataTable, returning pass or fail.
 */
using Logging;
using System.Data;

namespace Validate
{
    public abstract class TableValidator
    {
        public abstract bool Validate(DataTable dataTable);
    }
}
