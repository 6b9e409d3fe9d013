namespace Validate.Validation.ValidationCore
{
    /// <summary>
    /// Тип сообщения
    /// </summary>
    public enum MessageType
    {
        /// <summary>
        /// Ошибки валидации
        /// </summary>
        Error = 0,

        /// <summary>
        /// Предупреждение (жестко не блокирует. Решение о продолжении запроса принимает клиент )
        /// </summary>
        Warning = 1,

        /// <summary>
        /// Информационные сообщения
        /// </summary>
        Info = 2
    }
}
