# make check: builds the program, the stand-ins and the tests, starts the stand-ins, runs the tests.
# make run:   builds, starts the stand-ins and the program (ARGS=/activitylogger passes a switch).
export DISPLAY ?= :99
export MONO_IOMAP = all
export MONO_VISUAL_STYLES = gtkplus
OUT = bin/Debug/net48
XUNIT = $(shell dotnet nuget locals global-packages -l | sed 's/^[^/]*//')xunit.runner.console/2.9.3/tools/net452/xunit.console.exe

build:
	dotnet build stubs/ApiServer
	dotnet build tests
	gcc -shared -fPIC -o src/$(OUT)/User32.dll stubs/User32.c
	cp src/$(OUT)/User32.dll tests/$(OUT)/

check: build
	bash stubs/start.sh
	cd tests/$(OUT) && mono $(XUNIT) QuavaVan.Tests.dll -noshadow -parallel none

run: build
	bash stubs/start.sh
	cd src/$(OUT) && mono QuavaVan.exe $(ARGS)

.PHONY: build check run
