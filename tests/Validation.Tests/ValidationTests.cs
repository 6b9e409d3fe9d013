/*
 * Tests for the validation library, each giving the engines fixed validators through a small
 * in-test getter and recording model errors in a list that keeps their order. Separate tests check
 * that JsonValidatorEngine yields a single result and stops at the first fired rule, that
 * ModelStateValidationEngine records every fired rule, that ValidatorGetterCollection concatenates
 * its getters, and that SchemaTableValidator writes one Log line per missing column. The schema
 * test captures those lines by redirecting Console.Error and restores it afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using Logging;
using Validate;
using Validate.BusinessLogic.ValidationCore;
using Validate.Validation.ValidationCore;
using Xunit;

namespace Validation.Tests
{
    public class ValidationTests
    {
        private class Getter<T> : IValidatorGetter<T>
        {
            private readonly Validator<T>[] _validators;
            public Getter(params Validator<T>[] validators) { _validators = validators; }
            public IEnumerable<Validator<T>> Validators() { return _validators; }
        }

        private class ModelState : IModelStateWrapper
        {
            public readonly List<KeyValuePair<string, string>> Errors = new List<KeyValuePair<string, string>>();
            public bool IsValid { get { return Errors.Count == 0; } }
            public void AddModelError(string fieldName, string message) { Errors.Add(new KeyValuePair<string, string>(fieldName, message)); }
            public IEnumerable<KeyValuePair<string, string>> ToDictionary() { return Errors; }
        }

        /// <summary>
        /// Builds a validator whose key is either a MessageType for the JSON engine or a field name
        /// for the model-state engine.
        /// </summary>
        private static Validator<T> Rules<T>(T key, params ValidationPair[] pairs)
        {
            return new Validator<T>(key, pairs);
        }

        [Fact]
        public void JsonValidatorEngine_ReturnsTheMostSevereFirstFiredRule()
        {
            // Set only if the third Error rule's condition is evaluated, so it shows whether
            // evaluation stops at the first rule that fires.
            var laterRuleRan = false;
            var engine = new JsonValidatorEngine(new Getter<MessageType>(
                Rules(MessageType.Info, new ValidationPair(() => true, "info")),
                Rules(MessageType.Warning, new ValidationPair(() => true, "warning")),
                Rules(MessageType.Error,
                    new ValidationPair(() => false, "not fired"),
                    new ValidationPair(() => true, () => "error"),
                    new ValidationPair(() => laterRuleRan = true, "after"))));

            var result = engine.Validate();

            // Info and Warning rules also fire, yet the expected result is the Error validator's
            // message, which comes from the lazily built message overload.
            Assert.Equal(MessageType.Error, result.ResultMessageType);
            Assert.Equal("error", result.Message);
            Assert.False(laterRuleRan);
            // When no rule fires, the engine returns the empty result rather than null.
            Assert.True(new JsonValidatorEngine(new Getter<MessageType>(
                Rules(MessageType.Error, new ValidationPair(() => false, "x")))).Validate().IsEmpty());
        }

        [Fact]
        public void ModelStateValidationEngine_AddsEveryFiredRuleUnderItsKey()
        {
            var modelState = new ModelState();
            new ModelStateValidationEngine(new Getter<string>(
                Rules("Name", new ValidationPair(() => true, "empty"), new ValidationPair(() => false, "x"),
                    new ValidationPair(() => true, "short")),
                Rules("Age", new ValidationPair(() => true, "not a number")))).Validate(modelState);

            Assert.False(modelState.IsValid);
            // Errors follow validator order, then rule order within a validator; the unfired "x"
            // rule adds nothing.
            Assert.Equal(new[] { "Name:empty", "Name:short", "Age:not a number" },
                modelState.ToDictionary().Select(e => e.Key + ":" + e.Value));
        }

        [Fact]
        public void ValidatorGetterCollection_JoinsGettersInOrder_AndEmptyValidatorAddsNone()
        {
            // EmptyValidator contributes no validators, and the getter added later is appended
            // after the earlier ones.
            var collection = new ValidatorGetterCollection<string>(
                new Getter<string>(Rules("A"), Rules("B")), new EmptyValidator<string>());
            collection.Add(new Getter<string>(Rules("C")));

            Assert.Equal(new[] { "A", "B", "C" }, collection.Validators().Select(v => v.ValidationKey));
            Assert.Empty(new ValidatorGetterCollection<string>().Validators());
        }

        [Fact]
        public void SchemaTableValidator_LogsEachMissingColumnAsConfigured()
        {
            var table = new DataTable();
            table.Columns.Add("Name");
            var errors = new StringWriter();
            var standardError = Console.Error;
            // Log writes to Console.Error, so redirecting it here captures each logged missing
            // column.
            Console.SetError(errors);
            try
            {
                // Only "Age" and "[Email]" are reported, so the bracketed "[Name]" matches the
                // plain "Name" column.
                Assert.False(new SchemaTableValidator(new[] { "[Name]", "Age", "[Email]" }, new Log()).Validate(table));
                table.Columns.Add("Age");
                table.Columns.Add("Email");
                // With every column present this run logs nothing, so exactly two lines are
                // expected in total.
                Assert.True(new SchemaTableValidator(new[] { "[Name]", "Age", "[Email]" }, new Log()).Validate(table));
            }
            finally
            {
                // Restored in finally so that a failed assertion does not leave the error stream
                // redirected.
                Console.SetError(standardError);
            }

            // RemoveEmptyEntries drops the empty piece after the last newline.
            var lines = errors.ToString().Split(Environment.NewLine, StringSplitOptions.RemoveEmptyEntries);
            Assert.Equal(2, lines.Length);
            Assert.Contains("поле Age.", lines[0]);
            // The logged name keeps the brackets it was configured with.
            Assert.Contains("поле [Email].", lines[1]);
        }

        [Fact]
        public void ValidationResult_Queries()
        {
            var warning = new ValidationResult { ResultMessageType = MessageType.Warning, Message = "w" };
            // A Warning counts as error-or-warning but not as an error.
            Assert.True(warning.IsErrorOrWarning());
            Assert.False(warning.IsError());
            Assert.False(warning.IsInfo());
            Assert.Equal("Warning", warning.ResultMessageTypeToString());

            var info = new ValidationResult { ResultMessageType = MessageType.Info };
            Assert.True(info.IsInfo());
            Assert.False(info.IsErrorOrWarning());

            var empty = ValidationResult.Empty();
            Assert.True(empty.IsEmpty());
            Assert.False(empty.IsError() || empty.IsInfo() || empty.IsErrorOrWarning());
            // The empty result has no type name, which is why Program prints "(empty)" in its
            // place.
            Assert.Null(empty.ResultMessageTypeToString());
        }
    }
}
