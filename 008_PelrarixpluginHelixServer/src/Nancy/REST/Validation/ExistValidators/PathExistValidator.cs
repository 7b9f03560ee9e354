/*
 * Passes when the disk provider reports a folder at the value's string form; null fails.
 */
using FluentValidation.Validators;
using Pelrarix.Common.Disk;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
    public class PathExistValidator : PropertyValidator
    {
        private readonly IDiskProvider _diskProvider;

        public PathExistValidator(IDiskProvider diskProvider) : base("Path does not exist")
        {
            _diskProvider = diskProvider;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            if (context.PropertyValue == null)
            {
                return false;
            }

            // The value is converted with ToString, so a non-string property is checked by its
            // text form.
            return _diskProvider.FolderExists(context.PropertyValue.ToString());
        }
    }
}
