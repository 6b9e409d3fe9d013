/*
 * The getter's Validators method is called once, in the constructor; derived engines iterate the
 * sequence it returned.
 */
using System.Collections.Generic;

namespace Validate.Validation.ValidationCore
{
    public class ValidationEngineBase<T>
    {
        protected IEnumerable<Validator<T>> ValidationEntites;

        public ValidationEngineBase(IValidatorGetter<T> validatorGetter)
        {
            ValidationEntites = validatorGetter.Validators();
        }
    }
}
