/*
 * Abstracts a model-state store that collects field-keyed error messages;
 * ModelStateValidationEngine writes to it through AddModelError.
 */
using System.Collections.Generic;

namespace Validate.Validation.ValidationCore
{
    /// <summary>
    /// Интерфейс ModelState
    /// </summary>
    public interface IModelStateWrapper
    {
        bool IsValid { get; }

        void AddModelError(string fieldName, string message);

        IEnumerable<KeyValuePair<string, string>> ToDictionary();
    }
}
