// The namespace MqttConnection imports; no type of it is called yet.
namespace Valnenix.digiDevice.Domain
{
}
