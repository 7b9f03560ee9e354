/*
 * Maps a device name, matched case-insensitively via ToUpper, to a new actuator; unknown names
 * return null and a null name throws.
 */
using System;


namespace Access_Actuators
{
    public class FactoryActuators
	{
		public static IAccessActuators GetIActuator(string idName)
		{
			switch (idName.ToUpper())
			{
                case "ADAM-6060":
                    return new ClsAdam6060();
				case "AVIGILON":
					return new ClsAvigilonDO();
                case "HIKVISION":
                    return new ClsHikvisionDO();
				default:
					return null;
			}
		}

	}
}
