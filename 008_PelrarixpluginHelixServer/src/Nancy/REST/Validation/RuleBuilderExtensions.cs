using System.Collections.Generic;
using System.Linq;
using FluentValidation;

namespace Pelrarix.plugin.HelixServer.REST.Validation
{
    public static class RuleBuilderExtensions
    {
        public static IRuleBuilderOptions<T, int> IsZero<T>(this IRuleBuilder<T, int> ruleBuilder)
        {
            return ruleBuilder.Equal(0);
        }

        public static IRuleBuilderOptions<T, int> ValidId<T>(this IRuleBuilder<T, int> ruleBuilder)
        {
            return ruleBuilder.GreaterThan(0);
        }

        public static IRuleBuilderOptions<T, string> NotBlank<T>(this IRuleBuilder<T, string> ruleBuilder)
        {
            return ruleBuilder.Must(s => !string.IsNullOrWhiteSpace(s)).WithMessage("Must not be blank");
        }

        public static IRuleBuilderOptions<T, IEnumerable<TItem>> NotEmptyCollection<T, TItem>(this IRuleBuilder<T, IEnumerable<TItem>> ruleBuilder)
        {
            return ruleBuilder.Must(c => c != null && c.Any()).WithMessage("Must not be empty");
        }
    }
}
