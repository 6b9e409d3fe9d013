/*
 * Runs every string-keyed validator and adds one model-state error for each true condition, under
 * the validator's key.
 */
using System.Linq;

namespace Validate.Validation.ValidationCore
{
    public class ModelStateValidationEngine : ValidationEngineBase<string>
    {
        public ModelStateValidationEngine(IValidatorGetter<string> validatorGetter)
            : base(validatorGetter)
        {
            
        }

        public void Validate(IModelStateWrapper modelState)
        {
            foreach (var validationEntity in ValidationEntites)
            {
                // Unlike the JSON engine, every condition is evaluated and all true ones are
                // reported, so one key can receive several errors.
                var expressionsAndMessages = validationEntity.ExpressionAndMessage.Where(exprMsg => exprMsg.Condition());
                
                foreach (var condAndMessage in expressionsAndMessages)
                {
                    modelState.AddModelError(validationEntity.ValidationKey, condAndMessage.Message());
                }
            }
        }
    }
}
