/*
 * Self-test outcome: 0 not supported, 1 failed, 2 success.
 */
namespace Valnenix.digiDevice
{
	public enum SelfTestResult
	{
		NotSupported = 0x00,
		Failed = 0x01,
		Success = 0x02
	}
}
