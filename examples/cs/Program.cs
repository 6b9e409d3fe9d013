// Usage: Example field=value ... column ...
// Each field=value pair is a field of the user's input and a column of a one-row table; each bare
// word is a column that the table must have. An empty value breaks the rules below.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Logging;
using Validate;
using Validate.BusinessLogic.ValidationCore;
using Validate.Validation.ValidationCore;

var fields = args.Where(a => a.Contains('=')).Select(a => a.Split('=', 2)).ToList();
var columns = args.Where(a => !a.Contains('=')).ToArray();

var errors = new Validator<MessageType>(MessageType.Error,
    fields.Select(f => new ValidationPair(() => f[1].Length == 0, "Field '" + f[0] + "' is empty.")));
var result = new JsonValidatorEngine(new ValidatorGetterCollection<MessageType>(new Getters<MessageType>(errors), new EmptyValidator<MessageType>())).Validate();
Console.WriteLine("JsonValidatorEngine: {0} {1}", result.ResultMessageTypeToString() ?? "(empty)", result.Message);

var modelState = new ModelState();
new ModelStateValidationEngine(new Getters<string>(fields.Select(f =>
    new Validator<string>(f[0], new[] { new ValidationPair(() => f[1].Length == 0, "is empty") })).ToArray())).Validate(modelState);
Console.WriteLine("ModelStateValidationEngine: IsValid {0}", modelState.IsValid);
foreach (var error in modelState.ToDictionary())
    Console.WriteLine("  {0}: {1}", error.Key, error.Value);

var table = new DataTable();
table.Rows.Add(table.NewRow());
foreach (var field in fields)
{
    table.Columns.Add(field[0]);
    table.Rows[0][field[0]] = field[1];
}
var hasColumns = new SchemaTableValidator(columns, new Log()).Validate(table);
Console.WriteLine("SchemaTableValidator: {0}", hasColumns);

/// <summary>The validators a caller hands to an engine.</summary>
class Getters<T> : IValidatorGetter<T>
{
    private readonly Validator<T>[] _validators;
    public Getters(params Validator<T>[] validators) { _validators = validators; }
    public IEnumerable<Validator<T>> Validators() { return _validators; }
}

/// <summary>The caller's model state: the errors in the order they were added.</summary>
class ModelState : IModelStateWrapper
{
    private readonly List<KeyValuePair<string, string>> _errors = new List<KeyValuePair<string, string>>();
    public bool IsValid => _errors.Count == 0;
    public void AddModelError(string fieldName, string message) => _errors.Add(new KeyValuePair<string, string>(fieldName, message));
    public IEnumerable<KeyValuePair<string, string>> ToDictionary() => _errors;
}
