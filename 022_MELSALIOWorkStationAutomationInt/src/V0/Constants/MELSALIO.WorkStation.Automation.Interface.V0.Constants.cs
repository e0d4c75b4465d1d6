/*
 * Declares PropertyName's public parameterless constructor in this part of the partial class.
 */
namespace MELSALIO.WorkStation.Automation.Interface.V0.Constants {
	
    public sealed partial class PropertyName
    {
        public PropertyName()
        {
        }
    }
}
