/*
 * Supplies no validators, so an engine built on it has nothing to report.
 */
using System.Collections.Generic;

namespace Validate.Validation.ValidationCore
{
    public class EmptyValidator<T> : IValidatorGetter<T>
    {
        public IEnumerable<Validator<T>> Validators()
        {
            return new Validator<T>[] {};
        }
    }
}
