/*
 * Declares a contract for types that report measurement units as strings.
 */
namespace E8364C_Driver
{
    public interface IMeasurementUnits
    {
            string[] GetUnits();
    }
}
