# make: builds the stand-ins in stubs/ and both programs. make test: that, then all the tests.
# The tests need root (they link /dev/ttyUSBn and serve tcp:502), socat, and Xvfb for the window.
export SLXCOM_HOST = 127.0.0.1

all:
	$(MAKE) -C stubs
	dotnet build 001_ReadWriteData/src
	dotnet build 002_SuitcaseDemo/src

test: all
	dotnet test 001_ReadWriteData/tests
	xvfb-run -a dotnet test 002_SuitcaseDemo/tests

.PHONY: all test
