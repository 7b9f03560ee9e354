/*
 * Adds IsValidPath to rule builders for string properties, attaching a new PathValidator to each
 * rule.
 */
using FluentValidation;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public static class PathValidation
    {
        public static IRuleBuilderOptions<T, string> IsValidPath<T>(this IRuleBuilder<T, string> ruleBuilder)
        {
            return ruleBuilder.SetValidator(new PathValidator());
        }
    }
}
