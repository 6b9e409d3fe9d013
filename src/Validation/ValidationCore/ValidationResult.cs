/*
 * Carries the outcome of JsonValidatorEngine: a nullable MessageType plus its message, where a
 * null type means no validator triggered.
 */
namespace Validate.Validation.ValidationCore
{
    public class ValidationResult
    {
        /// <summary>
        /// Результат валидации
        /// </summary>
        public MessageType? ResultMessageType { get; set; }

        public string Message { get; set; }

        public bool IsError()
        {
            // The lifted comparison gives false for a null type instead of throwing.
            return ResultMessageType == MessageType.Error; 
        }

        public bool IsInfo()
        {
            return ResultMessageType == MessageType.Info;
        }

        public bool IsEmpty()
        {
            return !ResultMessageType.HasValue;
        }

        /// <summary>
        /// Преобразование результата валидации в строку.
        /// Если результат валидации не задан, то возвращается null
        /// </summary>
        /// <returns></returns>
        public string ResultMessageTypeToString()
        {
            // ToString on the enum gives its name, so Warning becomes "Warning".
            return ResultMessageType.HasValue ? ResultMessageType.ToString() : null;
        }

        public static ValidationResult Empty()
        {
            return new ValidationResult() { ResultMessageType = null, Message = null };
        }

        /// <summary>
        /// A null type is unequal to both values, so an empty result returns false.
        /// </summary>
        public bool IsErrorOrWarning()
        {
            return ResultMessageType == MessageType.Error || ResultMessageType == MessageType.Warning;
        }
    }
}
