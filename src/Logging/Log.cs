using System;

namespace Logging
{
    /// <summary>
    /// Log of a validation run: each error is written as one line to the standard error stream.
    /// </summary>
    public class Log
    {
        public void AddError(string message)
        {
            Console.Error.WriteLine("ERROR: " + message);
        }
    }
}
