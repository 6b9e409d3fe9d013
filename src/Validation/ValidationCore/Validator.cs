/*
 * Groups condition-message pairs under one key, such as a field name or a MessageType in the
 * engines.
 */
using System.Collections.Generic;
using System.Linq;
using Validate.BusinessLogic.ValidationCore;

namespace Validate.Validation.ValidationCore
{
    public class Validator<T>
    {
        public T ValidationKey { get; set; }
        public List<ValidationPair> ExpressionAndMessage { get; set; }

        public Validator(T validationKey, IEnumerable<ValidationPair> validationConditions)
        {
            ValidationKey = validationKey;
            // Materializes the input so later enumerations don't re-run a lazy source.
            ExpressionAndMessage = validationConditions.ToList();
        }
    }
}
