/*
 * Holds a lazily evaluated condition and message; the engines read the message only after the
 * condition returns true.
 */
using System;

namespace Validate.BusinessLogic.ValidationCore
{
    public class ValidationPair
    {
        public Func<bool> Condition { get; set; }
        public Func<string> Message { get; set; }

        public ValidationPair(Func<bool> condition, Func<string> message)
        {
            Condition = condition;
            Message = message;
        }

        public ValidationPair(Func<bool> condition, string message)
        {
            Condition = condition;
            // Wraps the fixed string so both constructors give the same Func shape.
            Message = () => message;
        }
    }
}
