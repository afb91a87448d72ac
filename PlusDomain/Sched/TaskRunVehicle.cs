/*
 * Plain subclass of TaskRunVehicleDO. Because it is not partial, it cannot gain members in another
 * part.
 */
namespace PlusDomain.Sched
{
    public class TaskRunVehicle : TaskRunVehicleDO
    {
    }
}
