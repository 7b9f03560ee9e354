namespace Access_Actuators
{
    public interface IAccessActuators
    {
        string LastErrorMessage { get; set; }
    }
}
