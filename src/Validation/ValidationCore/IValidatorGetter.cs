/*
 * Source of validators that the validation engines load in their constructors.
 */
using System.Collections.Generic;

namespace Validate.Validation.ValidationCore
{
    public interface IValidatorGetter<T>
    {
        IEnumerable<Validator<T>> Validators();
    }
}
