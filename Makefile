# make test: builds the stand-ins in stubs/, the program and its tests, and runs the tests.
# make run: builds the same and starts the program beside the stand-in measurement program (needs a display).
CFLAGS ?= -O2 -Wall
STUBS = stubs/libMessageTransceiver.so stubs/libSharedMemory.so stubs/me-standin
XUNIT = $(or $(NUGET_PACKAGES),$(HOME)/.nuget/packages)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export LD_LIBRARY_PATH := $(CURDIR)/stubs

stubs/lib%.so: stubs/%.c stubs/transceiver_address.h
	$(CC) $(CFLAGS) -shared -fPIC -o $@ $<

stubs/me-standin: stubs/me-standin.c stubs/transceiver_address.h
	$(CC) $(CFLAGS) -o $@ $<

test: $(STUBS)
	dotnet build tests/RemoteControllerVB.Tests.vbproj
	stubs/me-standin ME 1500 & pid=$$!; \
	xvfb-run -a mono $(XUNIT) tests/bin/Debug/net48/RemoteControllerVB.Tests.dll; status=$$?; \
	kill $$pid; exit $$status

run: $(STUBS)
	dotnet build src/RemoteControllerVB.vbproj
	stubs/me-standin & pid=$$!; \
	mono src/bin/Debug/net48/RemoteControllerVB.exe; status=$$?; \
	kill $$pid; exit $$status

.PHONY: test run
