# make test: builds the ocrdll stand-in, both parts, the example and the tests, then runs the tests.
# make run: starts VB Demo (needs a display; under xvfb-run where there is none).
RUNNER = $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export LD_LIBRARY_PATH := $(CURDIR)/stubs/ocrdll
export MONO_IOMAP := all

build:
	$(MAKE) -C stubs/ocrdll
	dotnet build tests/Tests.vbproj
	dotnet build SimpleOCX/example/Example.vbproj

test: build
	timeout 900 xvfb-run -a mono $(RUNNER) tests/bin/Debug/net48/Tests.dll -parallel none

run: build
	cd VBDemo/src/bin/Debug/net48 && mono VBDemo.exe
