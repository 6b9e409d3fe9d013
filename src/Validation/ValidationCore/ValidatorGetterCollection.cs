/*
 * Combines several validator sources into one: getters are passed to the constructor or added
 * later, and Validators concatenates their results in insertion order.
 */
using System.Collections.Generic;
using System.Linq;

namespace Validate.Validation.ValidationCore
{
    public class ValidatorGetterCollection<T> : IValidatorGetter<T>
    {
        private readonly List<IValidatorGetter<T>> _validatorGetters;

        /// <summary>
        /// Передает напрямую необходимые Validator
        /// </summary>
        /// <param name="validatorGetters"></param>
        public ValidatorGetterCollection(params IValidatorGetter<T>[] validatorGetters)
        {
            // ToList copies the params array, so later Add calls don't change the caller's array.
            _validatorGetters = validatorGetters.ToList();
        }

        /// <summary>
        /// Коллекция Validator заполняется на основе метода ValidationKeys
        /// </summary>
        public ValidatorGetterCollection()
        {
            _validatorGetters = new List<IValidatorGetter<T>>();
        }

        public void Add(IValidatorGetter<T> validatorGetter)
        {
            _validatorGetters.Add(validatorGetter);
        }

        public IEnumerable<Validator<T>> Validators()
        {
            // Builds a fresh list on each call, asking every getter again; duplicates are kept,
            // and an empty collection yields an empty list.
            var retVal = new List<Validator<T>>();

            foreach (var getter in _validatorGetters)
            {
                var items = getter.Validators();
                retVal.AddRange(items);
            }

            return retVal;
        }
    }
}
