/*
 * Evaluates validators keyed by MessageType and returns only the first triggered message as a
 * ValidationResult.
 */
using System.Linq;

namespace Validate.Validation.ValidationCore
{
    public class JsonValidatorEngine : ValidationEngineBase<MessageType>
    {
        public JsonValidatorEngine(IValidatorGetter<MessageType> validatorGetter) : base(validatorGetter)
        {
        }

        public ValidationResult Validate()
        {
            // Sorting by enum value puts Error (0) before Warning (1) and Info (2), so the most
            // severe triggered group wins; the sorted sequence is stored back in the field.
            ValidationEntites = ValidationEntites.OrderBy(el => el.ValidationKey);

            foreach (var validatorEntity in ValidationEntites)
            {
                // FirstOrDefault stops at the first true condition, so later conditions are not
                // evaluated.
                var expressionAndMessage = validatorEntity.ExpressionAndMessage.FirstOrDefault(expressionMessage => expressionMessage.Condition());
          
                if (expressionAndMessage != null)
                 {
                    return new ValidationResult()
                    {
                        ResultMessageType = validatorEntity.ValidationKey,
                        Message = expressionAndMessage.Message()
                    };
                }
            }

            // When nothing triggers, the result has no type, and IsEmpty returns true for it.
            return ValidationResult.Empty();
        }
    }
}
